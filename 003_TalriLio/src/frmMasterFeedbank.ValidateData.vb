' Validates the feed grid of the master feed bank form and, when every check passes, copies each
' changed row into the moMasterFeeds model so it can be saved. ValidateData first settles the cell
' still being edited. It commits that cell, records which column group changed in
' muChagedFeedsAsPerTab, and range-checks that one value. It then walks every grid row: it rejects
' rows with zero DM or a blank name, mill or source, resolves copied and new feeds, turns the
' recorded column groups into per-group edited flags, and writes identity, price, date, lab and
' nutrient fields into the model. The marker in each row's msChangedRow cell decides that path,
' and the first rejected row stops the walk. With Option Strict Off, cell values compared with
' strings or assigned to typed properties are converted at run time, so a value that cannot
' convert raises an exception that the Catch turns into a False result.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.SqlClient
Imports LanriVex.cConstantsChemcalComponents
Imports cCC = LanriVex.cConstantsChemcalComponents
Imports PriroZo
Imports SSIExcelSolutions
Imports LanriVex
Imports TalriLio.mdlGlobalSettingsV3

Partial Public Class frmMasterFeedbank
    Inherits System.Windows.Forms.Form


#Region "UI->VALIDATION"
    ''' <summary>
    ''' Returns True only when no check failed. bDataValid starts True and each failing check sets
    ''' it False. The checks on the edited cell keep running after a failure, so each one shows its
    ''' own message, but the row walk starts only if all of them passed. The result is assigned in
    ''' Finally, so both the GoTo exits and the Catch path reach it.
    ''' </summary>
    Private Function ValidateData() As Boolean
        Dim bDataValid As Boolean = False
        ' Loop counter over grid rows; it also indexes the msIsPriceEdited and
        ' msIsDetailsExceptPriceEdited arrays, which are therefore per grid row rather than per
        ' feed index.
        Dim NoOfRows_ProcessedAlready As Integer = 0
        ' Decides whether the current row is written to the model; it is set by the changed-marker
        ' tests in the row walk.
        Dim bToBeSaved As Boolean = False

        Dim nTemp As Integer
        Dim oFormuFeed As cFeed_Master


        bDataValid = False
        Dim sLogData As String = ""
        Dim sFeedName As String = ""
        Dim sFeedMillID As String = ""

        Dim sFeedSourceID As String = ""

        Dim sFeedNote As String = ""
        Dim iFeedIndex As Integer = 0
        Dim oCol As DataGridViewComboBoxCell = Nothing
        Dim lSelectedFeedRowIndex As Integer = 0
        Dim fDMVal As Single = 0
        Dim fMaximumValue As Single = 0
        Dim sValidationMsg As String = ""

        Dim sGroupName As String
        Dim oChangedData As ChangedDataAsPerTab
        Dim uInputGroupChangedData As ChangedDataAsPerTab


Try

        bDataValid = True


        Dim sCell_Value As String

        ' Only the cell still open in the editor is checked here. Its pending text is read through
        ' EditedFormattedValue because the cell's Value holds the old content until the edit is
        ' committed.
        If Not grdMasterFeeds.CurrentCell Is Nothing Then
            If (grdMasterFeeds.CurrentCell.IsInEditMode = True) Then
                If IsApplyFormatForColumn(grdMasterFeeds.CurrentCell.ColumnIndex) = True Then
                    ' A cleared formatted cell is treated as zero and is not validated. The row is
                    ' marked changed, and the feed index plus the column's group, taken from the
                    ' column Tag, are queued so the row walk can set that group's edited flag for
                    ' this feed.
                    If grdMasterFeeds.CurrentCell.EditedFormattedValue = "" Then  'Blank value is enetered
                        'Value has to be explicitly set to 0 before checking in Validated_NutValuesBeforePaste function of cMasterFeedbank
                        grdMasterFeeds.CurrentCell.Value = 0

                        grdMasterFeeds.Rows(grdMasterFeeds.CurrentRow.Index).Cells(msChangedRow).Value = "1" 'To ensure atleast neutral values are set back to defaults
                        '--Store the changed feed to be verified when displaying multiple groups in the Input tab
                        oChangedData = New ChangedDataAsPerTab
                        oChangedData.lFeedIndex = grdMasterFeeds.Rows(grdMasterFeeds.CurrentRow.Index).Cells(msFeedIndex).Value
                        oChangedData.sGroupName = grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Tag
                        ' The pair is added only when Contains finds no equal entry already in the
                        ' list.
                        If muChagedFeedsAsPerTab.Contains(oChangedData) Then
                        Else
                            muChagedFeedsAsPerTab.Add(oChangedData)
                        End If
                    Else
                        ' A non-blank value is checked against the whole current row. On failure
                        ' the returned message is shown between texts 841 and 840 and the form
                        ' stays invalid, though the edit is still committed below.
                        If Validated_NutValuesBeforePaste(grdMasterFeeds.CurrentRow, sValidationMsg) Then
                        Else
                            MessageBox.Show(mGlobal.GetLangString(841) & Space(1) & sValidationMsg & Space(1) & mGlobal.GetLangString(840), mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            bDataValid = False
                        End If
                    End If
                End If
                ' Committing moves the edited text into the cell Value, so later reads of Value in
                ' the row walk see the new content rather than the old one.
                grdMasterFeeds.CommitEdit(DataGridViewDataErrorContexts.Commit)
                If grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = cCC.General_DM Then
                    fDMVal = moGlobalGen.CDbl1("" & grdMasterFeeds.CurrentCell.EditedFormattedValue)

                    ' A DM of zero is rejected here for the edited cell; the row walk applies the
                    ' same rule to every row with the same message 699.
                    If fDMVal = 0 Then
                        MessageBox.Show(mGlobal.GetLangString(699), mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        bDataValid = False
                    End If
                End If
                'Checks for the values entered are less than min or more than max allowed

                If grdMasterFeeds.Rows(grdMasterFeeds.CurrentRow.Index).Cells(msChangedRow).Value = "1" Then
                    ' Range checks run only when the row is marked "1" and only for the column
                    ' being edited. The dNDF percentage and rate columns must not exceed 100: for
                    ' example, 100 passes and 100.5 fails. The message starts with the column
                    ' name.
                    If grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = cCC.General_DNDF_X _
                     Or grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = cCC.Rates_dNDF_12HR _
                     Or grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = cCC.Rates_dNDF_30HR _
                     Or grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = cCC.Rates_dNDF_72HR _
                     Or grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = cCC.Rates_dNDF_120HR _
                     Or grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = cCC.Rates_dNDF_240HR Then
                        fMaximumValue = moGlobalGen.CDbl1("" & grdMasterFeeds.CurrentCell.EditedFormattedValue)
                        If fMaximumValue > 100 Then
                            MessageBox.Show(grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name & " " & mGlobal.GetLangString(720), mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            bDataValid = False
                        Else
                        End If
                    End If

                    ' In vitro hours must lie from 1 to 240 inclusive, so 1 and 240 pass while 0
                    ' and 241 fail.
                    If grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name = cCC.General_dNDF_In_Vitro_Hours Then
                        fMaximumValue = moGlobalGen.CDbl1("" & grdMasterFeeds.CurrentCell.EditedFormattedValue)
                        If fMaximumValue < 1 Or fMaximumValue > 240 Then
                            MessageBox.Show(grdMasterFeeds.Columns(grdMasterFeeds.CurrentCell.ColumnIndex).Name & " " & mGlobal.GetLangString(721), mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            bDataValid = False
                        Else
                        End If
                    End If
                End If
            End If
        End If

        ' The row walk runs only if the edited-cell checks passed. moMasterFeedToCheck is replaced
        ' with a new cFeed_Master each time validation reaches this point, before any duplicate
        ' comparison uses it.
        If bDataValid = True Then
            moMasterFeedToCheck = New cFeed_Master
            For NoOfRows_ProcessedAlready = 0 To grdMasterFeeds.RowCount - 1
                ' Every row needs a non-zero DM. A row with zero DM falls to the Else at the end
                ' of the loop, which selects its DM cell and stops the walk, so later rows are
                ' neither checked nor written.
                fDMVal = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(cCC.General_DM).EditedFormattedValue)
                If fDMVal <> 0 Then
                    sFeedName = "" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msFeedName).Value
                    sFeedMillID = "" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msMill_ID).Value
                    sFeedSourceID = "" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msSourceID).Value
                    ' Name, mill and source must all be non-blank after trimming; otherwise the
                    ' Else below rejects the row.
                    If sFeedName.Trim <> "" And sFeedMillID.Trim <> "" And sFeedSourceID.Trim <> "" Then
                        ' iFeedIndex is the row's slot in moMasterFeeds, and every model write for
                        ' this row uses it.
                        iFeedIndex = moGlobalGen.CInt1("" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msFeedIndex).Value)
                        'If user edits the feed(7 columns) in the grid, add the feed to DB
                        ''' Detects the copied feed without changing the feed name, mill, source or any change;
                        ''' in that case it should copy after saving 3 tabs.
                        If "" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msChangedRow).Value = "1" Or "" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msChangedRow).Value = "12" Then
                            ' Marker "12" is a copied feed. If IsFeedPresent finds no feed with
                            ' this name, mill and source, the copy is accepted. If it finds one,
                            ' the copy is rejected with the duplicate message when the name, mill
                            ' or source at this row's slot in moMasterFeeds differs from the entry
                            ' at index nTemp in moMasterFeedToCheck.
                            If ("" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msChangedRow).Value = "12") Then
                                If IsFeedPresent(sFeedName, sFeedMillID, sFeedSourceID, nTemp) = False Then
                                    bToBeSaved = True 'Copied Feed
                                    ' The index is read again from the cell without CInt1, so
                                    ' Option Strict Off converts it at run time.
                                    iFeedIndex = grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msFeedIndex).Value
                                Else
                                    If moMasterFeeds.FeedName(iFeedIndex) <> moMasterFeedToCheck.FeedName(nTemp) Or moMasterFeeds.FeedMillID(iFeedIndex) <> moMasterFeedToCheck.FeedMillID(nTemp) Or moMasterFeeds.FeedSourceID(iFeedIndex) <> moMasterFeedToCheck.FeedSourceID(nTemp) Then
                                        grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Selected = True
                                        bDataValid = False
                                        bToBeSaved = False
                                        sLogData = mGlobal.GetLangString(526) & Space(1) & sFeedName.Trim & " - " & sFeedSourceID & " - " & sFeedMillID & Space(2) & mGlobal.GetLangString(527)
                                        sLogData = sLogData & vbNewLine & (mGlobal.GetLangString(67))
                                        MessageBox.Show(sLogData, mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        GoTo Exit_OfValidateData
                                    End If
                                End If
                            End If
                            ' Rows marked "1", and "12" rows that pass the copy check, reach this
                            ' point and are always saved.
                            bToBeSaved = True 'All edited feeds

                            ' Each queued entry for this feed index sets the edited flag of its
                            ' group. Names are compared in upper case against the language texts,
                            ' so case differences do not matter. Texts 100 and 101 both set the
                            ' General flag, and a name matching none of the fifteen texts sets
                            ' nothing.
                            For lSelectedFeedRowIndex = 0 To muChagedFeedsAsPerTab.Count - 1
                                uInputGroupChangedData = muChagedFeedsAsPerTab.Item(lSelectedFeedRowIndex)
                                If (uInputGroupChangedData.lFeedIndex = iFeedIndex) Then
                                    sGroupName = muChagedFeedsAsPerTab.Item(lSelectedFeedRowIndex).sGroupName.ToUpper
                                    If sGroupName = mGlobal.GetLangString(101).ToUpper Then
                                        moMasterFeeds.IsGeneralGroupEdited(iFeedIndex) = True
                                    ElseIf sGroupName = mGlobal.GetLangString(100).ToUpper Then
                                        moMasterFeeds.IsGeneralGroupEdited(iFeedIndex) = True
                                    ElseIf sGroupName = mGlobal.GetLangString(102).ToUpper Then
                                        moMasterFeeds.IsProtineGroupEdited(iFeedIndex) = True
                                    ElseIf sGroupName = mGlobal.GetLangString(103).ToUpper Then
                                        moMasterFeeds.IsCHOGroupEdited(iFeedIndex) = True
                                    ElseIf sGroupName = mGlobal.GetLangString(104).ToUpper Then
                                        moMasterFeeds.IsFATGroupEdited(iFeedIndex) = True
                                    ElseIf sGroupName = mGlobal.GetLangString(105).ToUpper Then
                                        moMasterFeeds.IsAAGroupEdited(iFeedIndex) = True
                                    ElseIf sGroupName = mGlobal.GetLangString(106).ToUpper Then
                                        moMasterFeeds.IsMineralGroupEdited(iFeedIndex) = True
                                    ElseIf sGroupName = mGlobal.GetLangString(107).ToUpper Then
                                        moMasterFeeds.IsVitaminesGroupEdited(iFeedIndex) = True
                                    ElseIf sGroupName = mGlobal.GetLangString(108).ToUpper Then
                                        moMasterFeeds.IsRatesGroupEdited(iFeedIndex) = True
                                    ElseIf sGroupName = mGlobal.GetLangString(109).ToUpper Then
                                        moMasterFeeds.IsIDsGroupEdited(iFeedIndex) = True
                                    ElseIf sGroupName = mGlobal.GetLangString(110).ToUpper Then
                                        moMasterFeeds.IsIDFAsGroupEdited(iFeedIndex) = True
                                    ElseIf sGroupName = mGlobal.GetLangString(111).ToUpper Then
                                        moMasterFeeds.IsAdditivesGroupEdited(iFeedIndex) = True
                                    ElseIf sGroupName = mGlobal.GetLangString(112).ToUpper Then
                                        moMasterFeeds.IsBioAvailsGroupEdited(iFeedIndex) = True
                                    ElseIf sGroupName = mGlobal.GetLangString(113).ToUpper Then
                                        moMasterFeeds.IsOptimizeGroupEdited(iFeedIndex) = True
                                    ElseIf sGroupName = mGlobal.GetLangString(672).ToUpper Then
                                        moMasterFeeds.IsMycotoxinGroupEdited(iFeedIndex) = True
                                    End If
                                End If
                            Next
                        ElseIf "" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msChangedRow).Value = "-1" Then
                            'Added for now because program goes through wrong flow 
                            'for new feed without changing the row index to -1
                            'Copy Feed Scenario -206
                            sFeedNote = ""
                            ' Marker "-1" is a new feed. The note at iFeedIndex is read before
                            ' AddFeed and written back after it, so the note carries over whatever
                            ' AddFeed does to that slot.
                            sFeedNote = moMasterFeeds.FeedNote(iFeedIndex)
                            ' On success the row is re-marked "1" and the index is written back
                            ' into the row. All fourteen group flags are then set so every group
                            ' of the new feed is saved. A failed AddFeed gets the same duplicate
                            ' message as a rejected copy and stops the walk.
                            If moMasterFeeds.AddFeed(iFeedIndex, sFeedName, sFeedSourceID, sFeedMillID) = True Then
                                moMasterFeeds.IsNewFeed(iFeedIndex) = True
                                bToBeSaved = True
                                grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msChangedRow).Value = "1"
                                grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msFeedIndex).Value = iFeedIndex
                                moMasterFeeds.IsAAGroupEdited(iFeedIndex) = True
                                moMasterFeeds.IsAdditivesGroupEdited(iFeedIndex) = True
                                moMasterFeeds.IsBioAvailsGroupEdited(iFeedIndex) = True
                                moMasterFeeds.IsCHOGroupEdited(iFeedIndex) = True
                                moMasterFeeds.IsFATGroupEdited(iFeedIndex) = True
                                moMasterFeeds.IsGeneralGroupEdited(iFeedIndex) = True
                                moMasterFeeds.IsIDFAsGroupEdited(iFeedIndex) = True
                                moMasterFeeds.IsIDsGroupEdited(iFeedIndex) = True
                                moMasterFeeds.IsMineralGroupEdited(iFeedIndex) = True
                                moMasterFeeds.IsOptimizeGroupEdited(iFeedIndex) = True
                                moMasterFeeds.IsProtineGroupEdited(iFeedIndex) = True
                                moMasterFeeds.IsRatesGroupEdited(iFeedIndex) = True
                                moMasterFeeds.IsVitaminesGroupEdited(iFeedIndex) = True
                                moMasterFeeds.IsMycotoxinGroupEdited(iFeedIndex) = True
                                moMasterFeeds.FeedNote(iFeedIndex) = sFeedNote
                            Else
                                grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Selected = True
                                bDataValid = False
                                bToBeSaved = False
                                sLogData = mGlobal.GetLangString(526) & Space(1) & sFeedName.Trim & " - " & sFeedSourceID & " - " & sFeedMillID & Space(2) & mGlobal.GetLangString(527)
                                sLogData = sLogData & vbNewLine & (mGlobal.GetLangString(67))
                                MessageBox.Show(sLogData, mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                GoTo Exit_OfValidateData
                            End If
                        Else
                            ' Any other marker means the row is unchanged. Its edited flag is
                            ' cleared and it is not saved, but only when the index does not exceed
                            ' NoOfFeedsInMasterFeedBank.
                            If moMasterFeeds.NoOfFeedsInMasterFeedBank >= iFeedIndex Then
                                moMasterFeeds.IsFeedEdited(iFeedIndex) = False 'reset flag
                                bToBeSaved = False
                            End If
                        End If
                    Else
                        ' A blank name shows text 68 and a blank source shows text 69. A blank
                        ' mill ID alone shows no message, yet the row is still selected and
                        ' validation fails.
                        If sFeedName.Trim = "" Then
                            MessageBox.Show(mGlobal.GetLangString(68), mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        ElseIf sFeedSourceID.Trim = "" Then
                            MessageBox.Show(mGlobal.GetLangString(69), mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                        grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Selected = True
                        bToBeSaved = False
                        bDataValid = False
                        GoTo Exit_OfValidateData
                    End If
                    If bToBeSaved = True Then
                        oFormuFeed = moMasterFeeds
                        ' Hyphens in the feed name and source ID are replaced with underscores in
                        ' the grid before copying, so "Corn-Silage" becomes "Corn_Silage". The
                        ' mill ID is copied unchanged. The duplicate checks above used the values
                        ' from before this replacement.
                        If grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msFeedName).Value.ToString().Contains("-") Then
                            grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msFeedName).Value = grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msFeedName).Value.ToString().Replace("-", "_")
                        End If

                        If grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msSourceID).Value.ToString().Contains("-") Then
                            grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msSourceID).Value = grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msSourceID).Value.ToString().Replace("-", "_")
                        End If
                        moMasterFeeds.FeedName(iFeedIndex) = "" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msFeedName).Value
                        moMasterFeeds.FeedMillID(iFeedIndex) = "" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msMill_ID).Value
                        moMasterFeeds.FeedSourceID(iFeedIndex) = "" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msSourceID).Value
                        moMasterFeeds.FeedType(iFeedIndex) = "" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msFeedType).Value
                        moMasterFeeds.IsFeedEdited(iFeedIndex) = True 'set only if feed is changed
                        moMasterFeeds.LastEditedBy(iFeedIndex) = cInit.CurrentLoggedInUser
                        moMasterFeeds.FeedNote(iFeedIndex) = "" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msFeedNoteDesc).Value
                        ' A blank copied-feed cell makes the feed its own source. For example,
                        ' with the cell empty and iFeedIndex 12, CopiedFeedIndex(12) becomes 12.
                        If "" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msCopiedFeedIndex).Value <> "" Then
                            moMasterFeeds.CopiedFeedIndex(iFeedIndex) = moGlobalGen.CInt1("" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msCopiedFeedIndex).Value)
                        Else
                            moMasterFeeds.CopiedFeedIndex(iFeedIndex) = iFeedIndex
                        End If
                        oCol = grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msFeedPWD)
                        If Not oCol Is Nothing Then sCell_Value = oCol.Value
                        moMasterFeeds.FeedPassword(iFeedIndex) = "" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msFeedPWD).Value
                        ' "T" for this grid row stamps the price date with the current time. Any
                        ' other value, or a missing array, keeps the date shown in the grid's
                        ' price-update cell.
                        If Not msIsPriceEdited Is Nothing Then
                            If msIsPriceEdited(NoOfRows_ProcessedAlready) = "T" Then
                                moMasterFeeds.PriceLastEditedOn(iFeedIndex) = Now
                            Else
                                moMasterFeeds.PriceLastEditedOn(iFeedIndex) = moGlobalGen.cDate1(grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msPriceLastUpdateDate).EditedFormattedValue)
                            End If
                        Else
                            moMasterFeeds.PriceLastEditedOn(iFeedIndex) = moGlobalGen.cDate1(grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msPriceLastUpdateDate).EditedFormattedValue)
                        End If

                        ' LastEditedOn changes only when msIsDetailsExceptPriceEdited exists. A
                        ' manually entered date takes precedence over the "T" marker, and with
                        ' neither the stored date is left as it was.
                        If Not msIsDetailsExceptPriceEdited Is Nothing Then
                            If mbDateUpdatedManually = True Then
                                moMasterFeeds.LastEditedOn(iFeedIndex) = moGlobalGen.cDate1(grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msLastUpdateDate).EditedFormattedValue)
                            ElseIf msIsDetailsExceptPriceEdited(NoOfRows_ProcessedAlready) = "T" Then
                                moMasterFeeds.LastEditedOn(iFeedIndex) = Now
                            End If
                        End If

                        ' The lock flag is the inverse of the row's msFeedUnlockable cell.
                        moMasterFeeds.IsFeedLockedForEditing(iFeedIndex) = Not grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msFeedUnlockable).Value
                        ' Composite feeds are forced to not purchased, and only they get
                        ' DisplayNutrientsSpecs copied here. The type test is an exact,
                        ' case-sensitive match on "Composite".
                        If grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msFeedType).Value <> "Composite" Then
                            moMasterFeeds.IsFeedPurchased(iFeedIndex) = grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msFeedPurchase).Value
                        Else
                            moMasterFeeds.IsFeedPurchased(iFeedIndex) = False
                            moMasterFeeds.DisplayNutrientsSpecs(iFeedIndex) = grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msDisplayNutrientSpecs).Value
                        End If

                        moMasterFeeds.FeedLab(iFeedIndex) = "" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msFeedLab).Value
                        moMasterFeeds.FeedLabSampleID(iFeedIndex) = "" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msFeedLabSampleID).Value
                        ' The sample date is copied only when the cell is neither empty nor "0";
                        ' otherwise the stored date is kept.
                        If Not grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msSampleSubmissionDate).Value.ToString() = "" And Not grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msSampleSubmissionDate).Value.ToString() = "0" Then
                            moMasterFeeds.SampleSubmissionDate(iFeedIndex) = moGlobalGen.cDate1(grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msSampleSubmissionDate).Value)
                        End If
                        moMasterFeeds.FeedPrice(iFeedIndex) = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msFeedPrice).Value)
                        moMasterFeeds.IsWorkingPriceofFeed(iFeedIndex) = moGlobalGen.cBool1("" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msFeedIWP).Value)
                        moMasterFeeds.TAG_ID(iFeedIndex) = "" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msTAG_ID).Value
                        moMasterFeeds.ALT_ID_1(iFeedIndex) = "" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msALT_ID_1).Value
                        moMasterFeeds.ALT_ID_2(iFeedIndex) = "" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msALT_ID_2).Value
                        moMasterFeeds.ALT_ID_3(iFeedIndex) = "" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msALT_ID_3).Value
                        moMasterFeeds.ALT_ID_4(iFeedIndex) = "" & grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(msALT_ID_4).Value
                        ' The row's nutrient values go to the feed at iFeedIndex through
                        ' AssignChemicalComponents, after the identity and price fields are set.
                        AssignChemicalComponents(grdMasterFeeds.Rows(NoOfRows_ProcessedAlready), iFeedIndex)
                        oFormuFeed = Nothing
                    End If
                Else
                    MessageBox.Show(mGlobal.GetLangString(699), mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    grdMasterFeeds.Rows(NoOfRows_ProcessedAlready).Cells(cCC.General_DM).Selected = True
                    bDataValid = False
                    GoTo Exit_OfValidateData
                End If
            Next
        End If
' Each GoTo jumps here with bDataValid already False. Execution then leaves the Try block and
' reaches Finally.
Exit_OfValidateData:
        Catch ex As Exception
        ' Any exception, including a failed run-time conversion of a cell value, makes the result
        ' False and is passed to moException.HandleException.
        bDataValid = False
        moException.HandleException(ex)
        Finally
            ValidateData = bDataValid
        End Try
    End Function
#End Region

End Class
