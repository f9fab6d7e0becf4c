' Handles the feed-type checklist and several grid helpers for the master feed list: which columns
' skip formatting, button enabling by permission, colour resets, building the set of selected rows
' for paste or delete, and writing edited nutrient groups back to moMasterFeeds.
' GenerateListForWhichDoNotApplyFormatting must build and sort maUnformattedColumns before
' IsApplyFormatForColumn can search it. CreateSeletedRowsCollection fills moSelectedGridViewRows
' and maiSelectedRowsIndex as a pair, and its paste mode sets btnPaste from the result.
' AssignChemicalComponents runs its group assigners in a fixed order and stops at the first one
' that fails.
#Region " Imports "

Imports LanriVex
Imports PriroZo

#End Region

Partial Public Class frmMasterFeedbank
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keeps the All and the other bulk entries consistent with the individual feed types whenever
    ''' the selection moves. SetItemChecked does not raise SelectedIndexChanged, so setting checks
    ''' inside this handler does not call it again.
    ''' </summary>
    Private Sub chklistFeedtype_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chklistFeedtype.SelectedIndexChanged
        ' Each branch tests both the selected text and its new check state, so checking and
        ' unchecking the same bulk entry take different branches.
        If chklistFeedtype.SelectedItem = GetLangString(100) And chklistFeedtype.GetItemChecked(chklistFeedtype.SelectedIndex) Then
            'If All is checked then get all text
            For iFeedType As Integer = 0 To chklistFeedtype.Items.Count - 1
                chklistFeedtype.SetItemChecked(iFeedType, True)
            Next

        ElseIf chklistFeedtype.SelectedItem = GetLangString(100) And chklistFeedtype.GetItemChecked(chklistFeedtype.SelectedIndex) = False Then
            ' Unchecking All clears every item, including Composite.
            For iFeedType As Integer = 0 To chklistFeedtype.Items.Count - 1
                chklistFeedtype.SetItemChecked(iFeedType, False)
            Next

        ElseIf chklistFeedtype.SelectedItem = GetLangString(886) And chklistFeedtype.GetItemChecked(chklistFeedtype.SelectedIndex) Then
            'Get all except All and Composite
            For iFeedType As Integer = 0 To chklistFeedtype.Items.Count - 1
                ' All and Composite are left unchecked here, so the GetLangString(886) entry
                ' selects only the plain feed types and never the two supersets.
                If chklistFeedtype.Items(iFeedType).ToString.Equals(GetLangString(100)) Or chklistFeedtype.Items(iFeedType).ToString.Equals(GetLangString(813)) Then
                    chklistFeedtype.SetItemChecked(iFeedType, False)
                Else
                    chklistFeedtype.SetItemChecked(iFeedType, True)
                End If
            Next

        ElseIf chklistFeedtype.SelectedItem = GetLangString(886) And chklistFeedtype.GetItemChecked(chklistFeedtype.SelectedIndex) = False Then
            'Uncheck all except All and Composite
            For iFeedType As Integer = 0 To chklistFeedtype.Items.Count - 1
                If chklistFeedtype.Items(iFeedType).ToString.Equals(GetLangString(100)) Or chklistFeedtype.Items(iFeedType).ToString.Equals(GetLangString(813)) Then
                Else
                    chklistFeedtype.SetItemChecked(iFeedType, False)
                End If
            Next
            ' The loop above leaves All and Composite as they were, and this line then unchecks
            ' index 0, so All ends unchecked while Composite keeps its state.
            chklistFeedtype.SetItemChecked(0, False)
        Else

            ' For an individual feed type, the clicked item keeps the state it now has, and index
            ' 0 and the last item are then unchecked. This relies on All being the first entry and
            ' Composite the last.
            If chklistFeedtype.GetItemChecked(chklistFeedtype.SelectedIndex) = True Then
                chklistFeedtype.SetItemChecked(chklistFeedtype.SelectedIndex, True)
            Else
                chklistFeedtype.SetItemChecked(chklistFeedtype.SelectedIndex, False)
            End If
            'uncheck All and Compsite since this two are super set
            chklistFeedtype.SetItemChecked(chklistFeedtype.Items.Count - 1, False)
            chklistFeedtype.SetItemChecked(0, False)
        End If


        ' Skipped while mbDataLoading is set, so checks applied while the form fills its data are
        ' not saved back.
        If mbDataLoading = False Then
            SaveFeedsAfterChange()
        End If
    End Sub

    ''' <summary>
    ''' Names listed here are grid columns that IsApplyFormatForColumn reports as not to be
    ''' formatted.
    ''' </summary>
    Private Sub GenerateListForWhichDoNotApplyFormatting()
        Try

            ' A new list is created on each call, so calling this again rebuilds the list rather
            ' than appending to the old one.
            maUnformattedColumns = New ArrayList
            maUnformattedColumns.Add(msSelect)
            maUnformattedColumns.Add(msFeedName)
            maUnformattedColumns.Add(msSourceID)
            maUnformattedColumns.Add(msMill_ID)

            maUnformattedColumns.Add(msFeedIndex)
            maUnformattedColumns.Add(msFeedIWP)
            maUnformattedColumns.Add(msFeedName)
            maUnformattedColumns.Add(msFeedPWD)
            maUnformattedColumns.Add(msFeedType)
            maUnformattedColumns.Add(msFeedUnlockable)
            maUnformattedColumns.Add(msFeedPurchase)


            maUnformattedColumns.Add(msChangedRow)
            maUnformattedColumns.Add(msFeedNote)
            maUnformattedColumns.Add(msFeedNoteDesc)
            maUnformattedColumns.Add(msFeedLab)
            maUnformattedColumns.Add(msFeedLabSampleID)
            maUnformattedColumns.Add(msSampleSubmissionDate)

            maUnformattedColumns.Add(msSampleSubmissionDates)
            maUnformattedColumns.Add(msTAG_ID)
            maUnformattedColumns.Add(msALT_ID_1)
            maUnformattedColumns.Add(msALT_ID_2)
            maUnformattedColumns.Add(msALT_ID_3)
            maUnformattedColumns.Add(msALT_ID_4)
            maUnformattedColumns.Add(msDisplayNutrientSpecs)

            ' The sort is required because IsApplyFormatForColumn uses BinarySearch, which only
            ' gives correct results on a list sorted with the same default comparer.
            maUnformattedColumns.Sort()

        Catch ex As Exception

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Returns True for columns that should be formatted. Names found in maUnformattedColumns return False,
    ''' and any error, such as a bad index or an unbuilt list, also returns False so the column is
    ''' left unformatted.
    ''' </summary>
    Private Function IsApplyFormatForColumn(ByVal iColIndex As Integer) As Boolean
        Dim bReturnFlag As Boolean = True
        Dim sColName As String = ""
        Try

            ' A column index outside the grid throws here, and the catch returns False.
            sColName = Me.grdMasterFeeds.Columns(iColIndex).Name
            ' BinarySearch returns a non-negative index on an exact match. A column whose Name
            ' equals msFeedNote, for example, is found and yields False, while a name not in the
            ' list gives a negative result and stays True.
            If maUnformattedColumns.BinarySearch(sColName) >= 0 Then
                bReturnFlag = False
            End If

        Catch oExcep As Exception
            bReturnFlag = False
            moException.HandleException(oExcep)
        Finally
            IsApplyFormatForColumn = bReturnFlag
        End Try
    End Function

    ''' <summary>
    ''' Applies grid-wide colours first and read-only column colours second, in that order, on a new
    ''' cColorSetting each time.
    ''' </summary>
    Private Sub ApplyColorSetting()
        Dim oColorSetting As cColorSetting
        Try
            oColorSetting = New cColorSetting

            Call oColorSetting.ApplyColorSetting_ForGrid(Me.grdMasterFeeds)
            Call oColorSetting.ApplyColorSettings_ForReadOnlyColumn(Me.grdMasterFeeds)
        Catch oExcep As Exception
            moException.HandleException(oExcep)
        Finally
            oColorSetting = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Enables the editing buttons from bFlag, limited by the value in gsPermissions(22).
    ''' </summary>
    Private Overloads Sub SetButtonStatus(ByVal bFlag As Boolean)
        Try
            Try
                ' btnSaveList is assigned three times and the last assignment, from the second
                ' permission block, decides its final state.
                btnSaveList.Enabled = bFlag
                ' Tracing the blocks: a value of 4 sets delete, copy and save to bFlag; a value of
                ' 3 leaves delete False but sets copy and save to bFlag; any other value turns all
                ' three off. A non-numeric value makes CDbl throw, and buttons already set keep
                ' their values.
                If CDbl(gsPermissions(22)) = 4 Then
                    btnDelete.Enabled = bFlag
                    btnSaveList.Enabled = bFlag
                Else
                    btnDelete.Enabled = False
                    btnSaveList.Enabled = False
                End If


                If CDbl(gsPermissions(22)) = 4 Or CDbl(gsPermissions(22)) = 3 Then
                    btnCopy.Enabled = bFlag
                    btnSaveList.Enabled = bFlag
                Else
                    btnCopy.Enabled = False
                    btnSaveList.Enabled = False
                End If

                ' btnUnSelectall follows bFlag whatever the permission value.
                btnUnSelectall.Enabled = bFlag
            Catch oExcep As Exception
                moException.HandleException(oExcep)
            End Try

        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Copies every row whose select cell is checked into moSelectedGridViewRows and records its
    ''' grid index in maiSelectedRowsIndex. With bForDelete False the rows are validated for
    ''' pasting; with True, rows used inside a composite need the user's confirmation.
    ''' </summary>
    Private Sub CreateSeletedRowsCollection(Optional ByVal bForDelete As Boolean = False)
        Dim bFeedExist As Boolean
        Dim bGoFlag As Boolean
        Dim iCnt As Integer
        Dim oRow As DataGridViewRow = Nothing
        Dim iCntCol As Integer
        Dim oComposite As cComposite_Master = Nothing
        Dim iCompositesCnt As Integer = 0
        Dim iCount As Integer = 0
        Dim sFeedName As String = ""
        Dim sSourceID As String = ""
        Dim sMillID As String = ""
        Dim sFeedType As String = ""
        Dim sMessage As String = "  "

        Try

            ' The collection is created once against grdMasterFeeds and cleared on later calls, so
            ' earlier selections never carry over.
            If moSelectedGridViewRows Is Nothing Then
                moSelectedGridViewRows = New DataGridViewRowCollection(Me.grdMasterFeeds)
            Else
                moSelectedGridViewRows.Clear()
            End If

            ' maiSelectedRowsIndex is cleared together with the row collection so the two stay the
            ' same length and in the same order.
            maiSelectedRowsIndex.Clear()

            'Before copying make arrangement to escape characters which is not valid for numeric fields 
            If Me.grdMasterFeeds.CurrentCell Is Nothing = False Then

                ' Committing and ending the edit first puts the value being typed into the cell's
                ' Value, so the select flag and nutrient values read below include it.
                If Me.grdMasterFeeds.CurrentCell.IsInEditMode = True Then
                    'Commit the current change
                    grdMasterFeeds.CommitEdit(DataGridViewDataErrorContexts.CurrentCellChange)
                    'Refresh the input (a check box has no editing control, and Mono's grid throws on its refresh)
                    If grdMasterFeeds.EditingControl IsNot Nothing Then grdMasterFeeds.RefreshEdit()
                    'Finish the editing 
                    grdMasterFeeds.EndEdit()
                End If

            End If

            'Populate the collection
            grdMasterFeeds.FirstDisplayedScrollingRowIndex = 0

            For iCnt = 0 To grdMasterFeeds.RowCount - 1
                bGoFlag = True
                bFeedExist = False
                ' A select cell that is empty or unchecked does not compare equal to True, so that
                ' row is skipped.
                If grdMasterFeeds.Rows(iCnt).Cells(msSelect).Value = True Then
                    If bForDelete = False Then
                        ' The first row that fails validation shows the warning and ends the loop.
                        ' Rows collected before it stay in the collection, so btnPaste can still
                        ' be enabled for them.
                        If Validated_NutValuesBeforePaste(grdMasterFeeds.Rows(iCnt), sMessage) = False Then
                            MessageBox.Show(GetLangString(839) & Space(1) & sMessage & Space(1) & GetLangString(840), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit For
                        End If

                    Else
                        'find any already exists 

                        If CType(grdMasterFeeds.Rows(iCnt).Cells(msFeedType).Value, String) Like "Composite" = False Then
                            ' Name, mill ID and source ID together identify the feed; all three
                            ' must match an entry in a composite.
                            sFeedName = CType(grdMasterFeeds.Rows(iCnt).Cells(msFeedName).Value, String)
                            sMillID = CType(grdMasterFeeds.Rows(iCnt).Cells(msMill_ID).Value, String)
                            sSourceID = CType(grdMasterFeeds.Rows(iCnt).Cells(msSourceID).Value, String)

                            ' The composites are loaded again for each selected non-composite row,
                            ' so each check sees the current composite data.
                            oComposite = New cComposite_Master
                            oComposite.GetComposites(False)

                            For iCompositesCnt = 0 To oComposite.NoOfCompositesInMasterFeedbank - 1
                                If bFeedExist = False Then
                                    For iCount = 0 To oComposite.FeedDetails(iCompositesCnt).NoOfFeedsInComposites - 1
                                        ' The search stops at the first composite that contains
                                        ' the feed. After that, bFeedExist makes the outer loop
                                        ' exit.
                                        If sFeedName = CType(oComposite.FeedDetails(iCompositesCnt), cFeed).FeedName(iCount) And sMillID = CType(oComposite.FeedDetails(iCompositesCnt), cFeed).FeedMillID(iCount) And sSourceID = CType(oComposite.FeedDetails(iCompositesCnt), cFeed).FeedSourceID(iCount) Then
                                            'Get the confirmation from the user to delete or not to delete
                                            sMessage = TalriLio.GetLangString(764) & " " & sFeedName & " " & sSourceID & " " & sMillID & " " & TalriLio.GetLangString(765) & vbCrLf & TalriLio.GetLangString(766) & vbCrLf & TalriLio.GetLangString(767)
                                            ' Yes keeps the row for deletion even though a
                                            ' composite uses it.
                                            If System.Windows.Forms.MessageBox.Show(sMessage, gsMessageBox_Title, System.Windows.Forms.MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                                                bFeedExist = True
                                                bGoFlag = True
                                                Exit For
                                            Else
                                                ' No excludes only this row; the loop continues with
                                                ' the next selected row.
                                                bGoFlag = False
                                                bFeedExist = True
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Else
                                    Exit For
                                End If
                            Next
                        Else
                            'Composites is already being exploded so that composites will be excluded 
                        End If
                    End If


                    If bGoFlag Then

                        ' Each cell value is copied into the clone one by one, so the collection
                        ' holds the values as they are at this moment rather than the grid's own
                        ' row.
                        oRow = grdMasterFeeds.Rows(iCnt).Clone
                        For iCntCol = 0 To grdMasterFeeds.ColumnCount - 1
                            oRow.Cells(iCntCol).Value = grdMasterFeeds.Rows(iCnt).Cells(iCntCol).Value
                        Next
                        moSelectedGridViewRows.Add(oRow)
                        ' The grid index is stored alongside the copy so later code can find the
                        ' source row for each collected row.
                        maiSelectedRowsIndex.Add(grdMasterFeeds.Rows(iCnt).Index)
                    End If
                End If
            Next
        Catch oExcep As Exception
            ' On an error the collection is emptied, so in paste mode the finally block disables
            ' btnPaste.
            moSelectedGridViewRows.Clear()
            MessageBox.Show(grdMasterFeeds.Rows(iCnt).Index)
            moException.HandleException(oExcep)
        Finally
            oComposite = Nothing
            ' Only paste mode changes btnPaste; a delete-mode call leaves it as it was.
            If bForDelete = False Then
                If moSelectedGridViewRows.Count > 0 Then
                    btnPaste.Enabled = True
                Else
                    btnPaste.Enabled = False
                End If
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Sets the text back to black in every row whose msChangedRow cell is not "0", then repaints
    ''' the grid.
    ''' </summary>
    Private Sub ResetColorToOriginal()
        Dim iColIndex As Integer = 0
        Dim iRowIndex As Integer = 0
        Try

            For iRowIndex = 0 To grdMasterFeeds.RowCount - 1
                ' An empty msChangedRow cell also differs from "0", so such rows are reset too.
                If grdMasterFeeds.Rows(iRowIndex).Cells(msChangedRow).Value <> "0" Then
                    ' Column 0 is skipped, so its colour is never reset here.
                    For iColIndex = 1 To grdMasterFeeds.ColumnCount - 1
                        grdMasterFeeds.Rows(iRowIndex).Cells(iColIndex).Style.ForeColor = Color.Black
                    Next
                End If
            Next
            grdMasterFeeds.Refresh()
        Catch oExcep As Exception
            moException.HandleException(oExcep)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a grid row's values into the feed at iIndex in moMasterFeeds, one nutrient group at a
    ''' time. It returns False for a Nothing row or when any group fails.
    ''' </summary>
    Private Overloads Function AssignChemicalComponents(ByVal oDataGridViewRow As DataGridViewRow, ByVal iIndex As Integer) As Boolean
        Dim bReturnFlag As Boolean = False

        Try
            If oDataGridViewRow Is Nothing = False Then

                ' Every later group runs only while bReturnFlag is True, so the first group that
                ' fails stops the rest, and its msErrorMessage is the one left in place.
                If AssignChemicalComponents_General(oDataGridViewRow, iIndex) Then
                    bReturnFlag = True
                End If

                ' Groups are written in a fixed order, so a failure part way leaves earlier groups
                ' written and later ones unchanged.
                If bReturnFlag Then bReturnFlag = AssignChemicalComponents_Protines(oDataGridViewRow, iIndex)

                If bReturnFlag Then bReturnFlag = AssignChemicalComponents_Vitamins(oDataGridViewRow, iIndex)

                If bReturnFlag Then bReturnFlag = AssignChemicalComponents_Minerals(oDataGridViewRow, iIndex)

                If bReturnFlag Then bReturnFlag = AssignChemicalComponents_Additives(oDataGridViewRow, iIndex)

                If bReturnFlag Then bReturnFlag = AssignChemicalComponents_CHO(oDataGridViewRow, iIndex)

                If bReturnFlag Then bReturnFlag = AssignChemicalComponents_Rates(oDataGridViewRow, iIndex)

                If bReturnFlag Then bReturnFlag = AssignChemicalComponents_FAT(oDataGridViewRow, iIndex)

                If bReturnFlag Then bReturnFlag = AssignChemicalComponents_IDs(oDataGridViewRow, iIndex)

                If bReturnFlag Then bReturnFlag = AssignChemicalComponents_BioAvails(oDataGridViewRow, iIndex)

                If bReturnFlag Then bReturnFlag = AssignChemicalComponents_AmioAcids(oDataGridViewRow, iIndex)

                If bReturnFlag Then bReturnFlag = AssignChemicalComponents_FAIDs(oDataGridViewRow, iIndex)

                If bReturnFlag Then bReturnFlag = AssignChemicalComponents_Optimizers(oDataGridViewRow, iIndex)

                'Mycotoxin
                If bReturnFlag Then bReturnFlag = AssignChemicalComponents_Mycotoxin(oDataGridViewRow, iIndex)
            End If
        Catch oExcep As Exception
            msErrorMessage = GetLangString(74)
            moException.HandleException(oExcep)
        Finally
            AssignChemicalComponents = bReturnFlag
        End Try
    End Function

    ''' <summary>
    ''' Copies the general nutrient cells into the feed's chemical components, but only when
    ''' IsGeneralGroupEdited reports that the group changed. Cells are found by the column names in
    ''' cConstantsChemcalComponents.
    ''' </summary>
    Private Overloads Function AssignChemicalComponents_General(ByVal oDataGridViewRow As DataGridViewRow, ByVal iIndex As Integer) As Boolean
        Dim bReturnFlag As Boolean = False

        Try
            'Set the changed value by the user 
            If moMasterFeeds.IsGeneralGroupEdited(iIndex) Then

                ' Prefixing each cell value with an empty string turns a Nothing cell into a
                ' string before CDbl1 converts it.
                With moMasterFeeds.FeedChemicalComponent(iIndex)
                    'Set the changed value by the user 
                    .General_Conc = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.General_Conc).Value)
                    .General_Density = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.General_Density).Value)
                    .General_DM = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.General_DM).Value)
                    .General_Forage = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.General_Forage).Value)
                    .General_NEl_3X = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.General_NEl_3X).Value)
                    .General_Vegetable_Fat = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.General_Vegetable_Fat).Value)
                    .General_Urea = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.General_Urea).Value)
                    .General_CP_NPN = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.General_CP_NPN).Value)
                    .General_UNDF = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.General_UNDF).Value)
                    .General_TSI = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.General_TSI).Value)
                    .General_Salt = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.General_Salt).Value)
                    .General_Inputted_TDN = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.General_Inputted_TDN).Value)
                    .General_Inputted_NEm = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.General_Inputted_NEm).Value)
                    .General_Inputted_NEg = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.General_Inputted_NEg).Value)
                    .General_Gosypol = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.General_Gosypol).Value)
                    .General_dStarch7 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.General_dStarch7).Value)
                    .General_dStarch2 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.General_dStarch2).Value)
                    .General_Animal_Protein = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.General_Animal_Protein).Value)
                    .General_DNDF_X = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.General_DNDF_X).Value)
                    .General_dNDF_In_Vitro_Hours = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.General_dNDF_In_Vitro_Hours).Value)
                    .General_Calibrate_Starch = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.General_Calibrate_Starch).Value)
                    .General_Calibrate_Fiber = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.General_Calibrate_Fiber).Value)
                    .General_GPN = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.General_GPN).Value)
                    .General_FPN = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.General_FPN).Value)

                End With
            End If
            ' Reached both after a write and when the group was not edited, so an unedited group
            ' counts as success and does not stop the chain.
            bReturnFlag = True
        Catch oExcep As Exception
            msErrorMessage = GetLangString(75)
            moException.HandleException(oExcep)

        Finally
            AssignChemicalComponents_General = bReturnFlag
        End Try
    End Function

    ''' <summary>
    ''' Follows the same pattern as the general group for the protein cells: they are written only
    ''' when IsProtineGroupEdited is true, and an exception sets msErrorMessage to GetLangString(76)
    ''' and returns False.
    ''' </summary>
    Private Overloads Function AssignChemicalComponents_Protines(ByVal oDataGridViewRow As DataGridViewRow, ByVal iIndex As Integer) As Boolean
        Dim bReturnFlag As Boolean = False

        Try
            If moMasterFeeds.IsProtineGroupEdited(iIndex) Then
                With moMasterFeeds.FeedChemicalComponent(iIndex)
                    .Protine_ADIP = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.Protine_ADIP).Value)
                    .Protine_CP = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.Protine_CP).Value)
                    .Protine_NDIPCP = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.Protine_NDIPCP).Value)
                    .Protine_NH3 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.Protine_NH3).Value)
                    .Protine_SP = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.Protine_SP).Value)
                    .Protine_RUP = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(LanriVex.cConstantsChemcalComponents.Protine_RUP).Value)
                End With
            End If
            ' An unedited protein group also returns True, so AssignChemicalComponents goes on to
            ' the vitamin group.
            bReturnFlag = True
        Catch oExcep As Exception
            msErrorMessage = GetLangString(76)
            moException.HandleException(oExcep)

        Finally
            AssignChemicalComponents_Protines = bReturnFlag
        End Try
    End Function

End Class
