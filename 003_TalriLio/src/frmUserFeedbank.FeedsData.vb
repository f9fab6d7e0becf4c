' Builds feed-type and mill filters from the form's checklists, hands them with the search text to
' a fresh cFeed_Master that fetches master feedbank feeds for grdMasterFeeds, and manages the user
' feedbank grid, grdSelectedFeeds, which these methods compare against and save. GetFeedsData runs
' GetMasterFeedsData first and only then fills the grid, so grdMasterFeeds row i and moMasterFeeds
' index i refer to the same feed, which IsFeedAlreadyAdded relies on. Changes are tracked in the
' hidden status cell of grdSelectedFeeds: matching feeds are set to "C", and a successful save
' resets every row to "O". The mbDataLoading flag is raised while feeds load and while those
' statuses are reset.
Imports ZenroMex
Imports PriroZo
Imports LanriVex
Partial Public Class frmUserFeedbank
    Inherits System.Windows.Forms.Form

#Region "Constants"

#End Region

#Region "Variables"

#End Region

#Region "Properties"



#End Region

#Region "Private Functions/Methods"

#Region "Get"

    ''' <summary>
    ''' Returns True only when GetFeedDetails reports success; any exception goes to moException and
    ''' gives False. A checklist with nothing checked yields an empty DataTable with no columns
    ''' rather than Nothing, so cFeed_Master always receives two table objects.
    ''' </summary>
    Private Function GetMasterFeedsData() As Boolean

        Dim llRet As Boolean = False
        Dim lireadCount As Integer
        Dim loFeedTypeTable As DataTable = Nothing
        Dim loMillTable As DataTable = Nothing
        lireadCount = 0

        Dim loDataRow As DataRow = Nothing
        Try
            loFeedTypeTable = New DataTable
            loMillTable = New DataTable

            If chklistFeedtype.CheckedItems.Count > 0 Then

                loFeedTypeTable.Columns.Add(New DataColumn(msFeedType))

                For lireadCount = 0 To chklistFeedtype.CheckedItems.Count - 1
                    ' The checked item whose text equals language string 100 is never copied into
                    ' the filter table; every other checked item gets one row.
                    If chklistFeedtype.CheckedItems(lireadCount) <> GetLangString(100) Then
                        loDataRow = loFeedTypeTable.NewRow()
                        ' Checklist items show translated text, so each is matched back to a fixed
                        ' English feed-type key. An item matching none of these strings still gets
                        ' a row, with its column left unset. For example, if string 876 reads
                        ' "Énergie", checking it stores "ENERGY".
                        If chklistFeedtype.CheckedItems(lireadCount).ToString.Equals(GetLangString(813)) Then ''COMPOSITE
                            loDataRow.Item(msFeedType) = "COMPOSITE"
                        ElseIf chklistFeedtype.CheckedItems(lireadCount).ToString.Equals(GetLangString(870)) Then ''ADDITIVE
                            loDataRow.Item(msFeedType) = "ADDITIVE"
                        ElseIf chklistFeedtype.CheckedItems(lireadCount).ToString.Equals(GetLangString(871)) Then ''AMINO ACID
                            loDataRow.Item(msFeedType) = "AMINO ACID"
                        ElseIf chklistFeedtype.CheckedItems(lireadCount).ToString.Equals(GetLangString(872)) Then ''ANIMAL PROTEIN
                            loDataRow.Item(msFeedType) = "ANIMAL PROTEIN"
                        ElseIf chklistFeedtype.CheckedItems(lireadCount).ToString.Equals(GetLangString(885)) Then ''CALF LIQUID FEED
                            loDataRow.Item(msFeedType) = "CALF LIQUID FEED"
                        ElseIf chklistFeedtype.CheckedItems(lireadCount).ToString.Equals(GetLangString(873)) Then ''COMMERCIAL FAT
                            loDataRow.Item(msFeedType) = "COMMERCIAL FAT"
                        ElseIf chklistFeedtype.CheckedItems(lireadCount).ToString.Equals(GetLangString(874)) Then ''COMMERCIAL MIN/VIT
                            loDataRow.Item(msFeedType) = "COMMERCIAL MIN/VIT"
                        ElseIf chklistFeedtype.CheckedItems(lireadCount).ToString.Equals(GetLangString(875)) Then ''COMMERCIAL PROTEIN
                            loDataRow.Item(msFeedType) = "COMMERCIAL PROTEIN"
                        ElseIf chklistFeedtype.CheckedItems(lireadCount).ToString.Equals(GetLangString(876)) Then ''ENERGY
                            loDataRow.Item(msFeedType) = "ENERGY"
                        ElseIf chklistFeedtype.CheckedItems(lireadCount).ToString.Equals(GetLangString(104)) Then ''FAT
                            loDataRow.Item(msFeedType) = "FAT"
                        ElseIf chklistFeedtype.CheckedItems(lireadCount).ToString.Equals(GetLangString(877)) Then ''GRAIN TYPE FORAGE
                            loDataRow.Item(msFeedType) = "GRAIN TYPE FORAGE"
                        ElseIf chklistFeedtype.CheckedItems(lireadCount).ToString.Equals(GetLangString(878)) Then ''HAY CROP FORAGE
                            loDataRow.Item(msFeedType) = "HAY CROP FORAGE"
                        ElseIf chklistFeedtype.CheckedItems(lireadCount).ToString.Equals(GetLangString(879)) Then ''MIN/VIT
                            loDataRow.Item(msFeedType) = "MIN/VIT"
                        ElseIf chklistFeedtype.CheckedItems(lireadCount).ToString.Equals(GetLangString(880)) Then ''PLANT PROTEIN
                            loDataRow.Item(msFeedType) = "PLANT PROTEIN"
                        ElseIf chklistFeedtype.CheckedItems(lireadCount).ToString.Equals(GetLangString(881)) Then ''TROPICAL ENERGY
                            loDataRow.Item(msFeedType) = "TROPICAL ENERGY"
                        ElseIf chklistFeedtype.CheckedItems(lireadCount).ToString.Equals(GetLangString(882)) Then ''TROPICAL GRAIN FORAGE
                            loDataRow.Item(msFeedType) = "TROPICAL GRAIN FORAGE"
                        ElseIf chklistFeedtype.CheckedItems(lireadCount).ToString.Equals(GetLangString(883)) Then ''TROPICAL HAY CROP FORAGE
                            loDataRow.Item(msFeedType) = "TROPICAL HAY CROP FORAGE"
                        ElseIf chklistFeedtype.CheckedItems(lireadCount).ToString.Equals(GetLangString(884)) Then ''TROPICAL PROTEIN
                            loDataRow.Item(msFeedType) = "TROPICAL PROTEIN"
                        End If
                        loFeedTypeTable.Rows.Add(loDataRow)
                    End If
                Next
            End If


            ' Unlike feed types, mill items are stored exactly as displayed, so the checklist text
            ' is taken to be the mill ID itself.
            If chklistMill.CheckedItems.Count > 0 Then
                loMillTable.Columns.Add(New DataColumn(msMill_ID))

                For lireadCount = 0 To chklistMill.CheckedItems.Count - 1
                    loDataRow = loMillTable.NewRow()
                    loDataRow.Item(msMill_ID) = chklistMill.CheckedItems(lireadCount).ToString
                    loMillTable.Rows.Add(loDataRow)
                Next
            End If

            '       /* Create Master Feed instance */
            moMasterFeeds = New cFeed_Master
            ' Language strings 8 and 9 are also the Name and Source column headers of
            ' grdSelectedFeeds, so the search combo text is matched against those same
            ' translations. Any other text sets SearchInColumn.None, while the search string is
            ' still passed.
            If cmbSearchIn.Text = GetLangString(8) Then
                moMasterFeeds.SearchInColumn = SearchInColumn.InFeedName
            ElseIf cmbSearchIn.Text = GetLangString(9) Then
                moMasterFeeds.SearchInColumn = SearchInColumn.InSourceID
            Else
                moMasterFeeds.SearchInColumn = SearchInColumn.None
            End If
            moMasterFeeds.FeedSearchString = txtSearchFor.Text
            moMasterFeeds.FeedTypesToGetFeed = loFeedTypeTable
            moMasterFeeds.MillIDsToGetFeed = loMillTable
            moMasterFeeds.SourceToGetFeeds = SourceForFeed.FromMasterFeedbank

            ' moMasterFeeds has just been replaced by a new instance, so earlier results are gone
            ' even when this fetch fails.
            If moMasterFeeds.GetFeedDetails Then
                llRet = True
            End If

        Catch loEx As Exception
            '*** On error, set return value to indicate failure ***
            llRet = False
            moException.HandleException(loEx)
        Finally
            ' Any exception is passed to moException and ends up here as False.
            GetMasterFeedsData = llRet
        End Try
    End Function

    ''' <summary>
    ''' Counter and colours are refreshed only when SetDataToGrid reports it placed data; a False
    ''' result, or a failed fetch, leaves lblStatus and the grid as the called code left them.
    ''' </summary>
    Private Sub GetFeedsData()
        Try

            mbDataLoading = True
            ''** Master Feedbank 
            If GetMasterFeedsData() = True Then
                ' The label is cleared before SetDataToGrid, which receives lblStatus and the
                ' status strip to write its own messages.
                lblStatus.Text = ""

                If moMasterFeeds IsNot Nothing Then
                    If mHandleFeedForm.SetDataToGrid(moMasterFeeds, lblStatus, oStatusStrip) Then
                        Call SetCounterStatus()
                        Call ApplyColorSettings(grdMasterFeeds)
                    Else
                        'ok to have no master feed data.
                    End If

                End If

            End If

            mbDataLoading = False
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' EditedFormattedValue is read rather than Value, so a checkbox the user has just ticked but
    ''' not yet committed already counts. The loop stops at the first ticked row; an empty grid
    ''' gives False.
    ''' </summary>
    Private Function IsAnotherRowSelected() As Boolean
        Dim liIndex As Integer = 0
        Dim llRet As Boolean = False
        Try
            For liIndex = 0 To grdMasterFeeds.RowCount - 1
                If grdMasterFeeds.Rows(liIndex).Cells(msSelect).EditedFormattedValue = True Then
                    llRet = True
                    Exit For
                End If
            Next liIndex
        Catch oException As Exception
            llRet = False
            moException.HandleException(oException)
        Finally
            IsAnotherRowSelected = llRet
        End Try
    End Function

    ''' <summary>
    ''' True as soon as any user feedbank row has status "C", which IsFeedAlreadyAdded and
    ''' IsFeedPresent set. SaveFeeds resets every row to "O", so after a save this returns False
    ''' until a feed is matched again.
    ''' </summary>
    Private Function IsUserFeedbankChanged() As Boolean
        Dim liIndex As Integer = 0
        Dim llRet As Boolean = False
        Try
            For liIndex = 0 To grdSelectedFeeds.RowCount - 1
                If grdSelectedFeeds.Rows(liIndex).Cells(msFeedStatus).Value = "C" Then
                    llRet = True
                    Exit For
                End If
            Next liIndex
        Catch oException As Exception
            llRet = False
            moException.HandleException(oException)
        Finally
            IsUserFeedbankChanged = llRet
        End Try
    End Function

#End Region

#Region "Initialising Form"

    ''' <summary>
    ''' Rebuilds the five columns of grdSelectedFeeds. The permission check sets mbAllowToDelete:
    ''' only a permission value of exactly 4 allows deletion.
    ''' </summary>
    Private Sub AddColumnsToUserFeeedbankFeeds()
        Dim loColumn As DataGridViewTextBoxColumn = Nothing
        Try

            ''Allow delete as there may be change of threshold - Pilot
            If gsPermissions(JALNENEXUserSecurity.Menu_UpdateJALNENEXUserFeedbank) = 4 Then
                mbAllowToDelete = True
            Else
                mbAllowToDelete = False
            End If

            ' Clearing first means a repeat call rebuilds the columns instead of adding a
            ' duplicate set.
            grdSelectedFeeds.Columns.Clear()

            loColumn = New DataGridViewTextBoxColumn
            With loColumn
                .Name = msFeedName
                .HeaderText = GetLangString(8)  '"Name"
                .ReadOnly = True
                .Width = 145
            End With
            grdSelectedFeeds.Columns.Add(loColumn)
            loColumn = Nothing ''I wasn't sure if re-using that varible would affect the grid in some way

            loColumn = New DataGridViewTextBoxColumn
            With loColumn
                .Name = msSourceID
                .HeaderText = GetLangString(9)  ''"Source"
                .ReadOnly = True
                .Width = 60
                .Visible = True
            End With
            grdSelectedFeeds.Columns.Add(loColumn)
            loColumn = Nothing

            ' The hidden index, mill and status columns hold the data that the name/source/mill
            ' matching and the "C"/"O" change tracking read and write.
            loColumn = New DataGridViewTextBoxColumn
            With loColumn
                .Name = msFeedIndex
                .HeaderText = GetLangString(716)  ''"Feed Index"
                .ReadOnly = True
                .Visible = False
            End With
            grdSelectedFeeds.Columns.Add(loColumn)
            loColumn = Nothing

            loColumn = New DataGridViewTextBoxColumn
            With loColumn
                .Name = msMill_ID
                .HeaderText = GetLangString(717)
                .ReadOnly = True
                .Visible = False
            End With
            grdSelectedFeeds.Columns.Add(loColumn)
            loColumn = Nothing

            loColumn = New DataGridViewTextBoxColumn
            With loColumn
                .Name = msFeedStatus
                .HeaderText = GetLangString(718)  ''"Feed Status"
                .ReadOnly = True
                .Visible = False
            End With
            grdSelectedFeeds.Columns.Add(loColumn)
            loColumn = Nothing

            With grdSelectedFeeds
                .AllowUserToAddRows = False
                .AllowUserToResizeColumns = False
                .AllowUserToResizeRows = False
                .RowHeadersWidth = 20     ''By default the width is 40: Newsletter 20061214 
                ' The grid deletes no rows itself: grdSelectedFeeds_KeyDown takes the Delete key.
                .AllowUserToDeleteRows = False
                ' RowHeaderSelect lets whole rows be picked by their header while cells can still
                ' be selected singly.
                .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The grid-wide colour setting is applied before the read-only-column setting. The
    ''' cColorSetting instance lives only for this call.
    ''' </summary>
    Private Sub ApplyColorSettings(ByRef oGrid As DataGridView)
        Dim oColorSetting As cColorSetting = New cColorSetting
        Try

            oColorSetting.ApplyColorSetting_ForGrid(oGrid)
            oColorSetting.ApplyColorSettings_ForReadOnlyColumn(oGrid)

        Catch loEx As Exception
            moException.HandleException(loEx)
        Finally
            oColorSetting = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Select All is enabled only when the master grid has rows; Unselect All is disabled in both
    ''' branches, since nothing is ticked yet at this point.
    ''' </summary>
    Private Sub SetSelectUnselectStatus()
        Try
            If (grdMasterFeeds.RowCount > 0) Then
                btnSelectAll.Enabled = True
                btnUnSelectAll.Enabled = False
                grdMasterFeeds.Enabled = True
            Else
                btnSelectAll.Enabled = False
                btnUnSelectAll.Enabled = False
                grdMasterFeeds.Enabled = False
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' iGrdIndex indexes both grdMasterFeeds and moMasterFeeds, so the grid must still show the
    ''' current moMasterFeeds. Returns False when AddFeed succeeds (the feed was new) and True when
    ''' it refuses. Either way, a user grid row with the same name, source and mill is marked "C"
    ''' and its index is returned through iSelectedGridRowIndex, else -1. For example: master row 3
    ''' is refused, and user row 5 matches all three values, so the function returns True, sets 5,
    ''' and row 5 shows "C".
    ''' </summary>
    Private Function IsFeedAlreadyAdded(ByVal iGrdIndex As Integer, ByRef iSelectedGridRowIndex As Integer) As Boolean
        Dim loDataGridRow As DataGridViewRow
        Dim liFeedIndex As Integer = 0
        Dim liRowIndex As Integer = 0
        Dim lsFeedName As String
        Dim lsFeedSourceID As String
        Dim lsMillID As String
        Dim llRet As Boolean = False

        Try
            ' The ByRef index is reset first, so a caller never sees a value left over from an
            ' earlier call, even if an exception follows.
            iSelectedGridRowIndex = -1


            loDataGridRow = grdMasterFeeds.Rows(iGrdIndex)

            lsFeedName = moMasterFeeds.FeedName(iGrdIndex)
            lsFeedSourceID = moMasterFeeds.FeedSourceID(iGrdIndex)
            lsMillID = moMasterFeeds.FeedMillID(iGrdIndex)

            If moUserFeedbankFeeds IsNot Nothing Then
                ' AddFeed receives the feed's name, source and mill together with the company ID,
                ' and liFeedIndex is passed as 0. When moUserFeedbankFeeds is Nothing, nothing is
                ' added or searched and the result stays False.
                If moUserFeedbankFeeds.AddFeed(liFeedIndex, lsFeedName, lsFeedSourceID, lsMillID, cCompany.CompanyId) Then
                    llRet = False
                Else
                    llRet = True
                End If

                ''check if feed is re operated and update the status.
                For liRowIndex = 0 To grdSelectedFeeds.RowCount - 1
                    ' All three values must match; CStr turns an empty cell into an empty string,
                    ' so rows with empty values compare equal to empty master values.
                    If (lsFeedName = CStr(grdSelectedFeeds.Rows(liRowIndex).Cells(msFeedName).Value) And
                        lsFeedSourceID = CStr(grdSelectedFeeds.Rows(liRowIndex).Cells(msSourceID).Value) And
                        lsMillID = CStr(grdSelectedFeeds.Rows(liRowIndex).Cells(msMill_ID).Value)) Then
                        grdSelectedFeeds.Rows(liRowIndex).Cells(msFeedStatus).Value = "C"
                        iSelectedGridRowIndex = liRowIndex
                        Exit For
                    End If
                Next
            End If

            loDataGridRow = Nothing

        Catch oException As Exception
            llRet = False
            moException.HandleException(oException)
        Finally
            IsFeedAlreadyAdded = llRet
        End Try
    End Function

    ''' <summary>
    ''' Looks for the first ticked master row that already exists in the user feedbank grid,
    ''' matching on name, source and mill, and stops at the first such pair. True means at least one
    ''' ticked feed is already present; an empty or unticked master grid gives False.
    ''' </summary>
    Private Function IsFeedPresent() As Boolean
        Dim liIndex As Integer
        Dim liFeedIndex As Integer
        Dim lsSelectedFeedName As String
        Dim lsFeedName As String
        Dim lsSelectedSourceID As String
        Dim lsFeedSourceID As String
        Dim lsSelectedMillID As String
        Dim lsFeedMillID As String
        Dim llFeedMatch As Boolean = False
        Dim llRet As Boolean = False

        Try
            For liIndex = 0 To grdMasterFeeds.RowCount - 1
                If grdMasterFeeds.Rows(liIndex).Cells(msSelect).EditedFormattedValue = True Then
                    ' Prefixing "" turns a cell value of Nothing into an empty string before
                    ' comparison.
                    lsFeedName = "" & grdMasterFeeds.Rows(liIndex).Cells(msFeedName).Value
                    lsFeedSourceID = "" & grdMasterFeeds.Rows(liIndex).Cells(msSourceID).Value
                    lsFeedMillID = "" & grdMasterFeeds.Rows(liIndex).Cells(msMill_ID).Value

                    '** Check if feed is already present in grid
                    For liFeedIndex = 0 To grdSelectedFeeds.RowCount - 1
                        lsSelectedFeedName = "" & grdSelectedFeeds.Rows(liFeedIndex).Cells(msFeedName).Value
                        lsSelectedSourceID = "" & grdSelectedFeeds.Rows(liFeedIndex).Cells(msSourceID).Value
                        lsSelectedMillID = "" & grdSelectedFeeds.Rows(liFeedIndex).Cells(msMill_ID).Value
                        '** If feed is present, then do not add it. Show a warning to user
                        If (lsSelectedFeedName = lsFeedName And lsSelectedSourceID = lsFeedSourceID And lsSelectedMillID = lsFeedMillID) Then
                            ' A matched row is set to "C" unless its status is "D"; a "D" row
                            ' keeps its status but still counts as a match.
                            If grdSelectedFeeds.Rows(liFeedIndex).Cells(msFeedStatus).Value <> "D" Then
                                grdSelectedFeeds.Rows(liFeedIndex).Cells(msFeedStatus).Value = "C"
                            End If
                            llFeedMatch = True
                            llRet = True
                            Exit For
                        End If
                    Next

                    ' The inner loop's Exit For only leaves the user-grid scan; this line also
                    ' ends the master-grid scan once a match is found.
                    If llFeedMatch = True Then Exit For
                End If
            Next
        Catch oException As Exception
            llRet = False
            moException.HandleException(oException)
        Finally
            IsFeedPresent = llRet
        End Try

    End Function
#End Region

    ''' <summary>
    ''' Only the result of moUserFeedbankFeeds.SaveFeedDetails decides success. On success the Save
    ''' and Transfer buttons are disabled, a confirmation is shown, and all user grid statuses
    ''' become "O". On failure only a non-empty ErrorMessage is shown, and the grid is left
    ''' unchanged.
    ''' </summary>
    Private Function SaveFeeds() As Boolean
        Dim llret As Boolean = False
        Dim llNoOfRowsDeleted As Boolean = True
        Dim liRowIndex As Integer = 0
        ' This EventArgs instance is passed to UnCheckAllFeedsFromGrid as its event argument.
        Dim eaDblClick As New EventArgs ''Used to uncheck the checkbox when a feed is transfered to user feedbank
        Try
            llret = moUserFeedbankFeeds.SaveFeedDetails

            If llret = True Then

                btnSave.Enabled = False
                ' The confirmation text depends on the feed-list option: string 311 when it is
                ' checked, else 310.
                If optFeedList.Checked Then
                    System.Windows.Forms.MessageBox.Show(GetLangString(311), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    System.Windows.Forms.MessageBox.Show(GetLangString(310), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                ' The master grid checkboxes are cleared only when the feed-list option is not
                ' checked.
                If optFeedList.Checked <> True Then
                    Call UnCheckAllFeedsFromGrid(grdMasterFeeds, eaDblClick)
                End If
                btnTransferToUserFB.Enabled = False

                ' mbDataLoading is raised around the status reset, as it is around loading in
                ' GetFeedsData.
                mbDataLoading = True
                For liRowIndex = 0 To grdSelectedFeeds.RowCount - 1
                    ' Every row becomes "O", so a new change can be detected afterwards.
                    grdSelectedFeeds.Rows(liRowIndex).Cells(msFeedStatus).Value = "O"
                Next
                mbDataLoading = False

            Else

                If moUserFeedbankFeeds.ErrorMessage <> "" Then
                    System.Windows.Forms.MessageBox.Show(moUserFeedbankFeeds.ErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If


        Catch ex As Exception
            llret = False
            moException.HandleException(ex)
        Finally
            SaveFeeds = llret
        End Try

    End Function

End Class
