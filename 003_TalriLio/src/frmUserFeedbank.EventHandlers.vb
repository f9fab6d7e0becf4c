' Lets the user fill a user feedbank with feeds taken from the master feedbank, and also delete,
' configure or save it. A search through moMasterFeeds fills the master grid. Checked master rows
' are copied into grdSelectedFeeds with status "C", while a feedbank checked in chkFeedbanks is
' first upgraded and then loaded with status "O". Saving builds a fresh moUserFeedbankFeeds from
' the checked feedbank and the grid. mbDataLoading is set around changes made by code, so the
' ItemCheck and CellValueChanged handlers ignore them.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports ZenroMex.Utilities
Imports PriroZo
Imports ssiexpsolNet
Imports LanriVex.General_Functions
Imports LanriVex
Imports Newtonsoft.Json


Partial Public Class frmUserFeedbank
    Inherits System.Windows.Forms.Form

#Region "Functions for Upgrade 9.4 to Upgrade 10.0"

    ''' <summary>
    ''' The Function update the values of biotin and cholin by multiplying its value by 10000
    ''' </summary>
    Private Function UpdateUserFeedbank_Biotin_Choline_Values(ByVal oDatbase As cDatabase, ByRef sErrorMsg As String) As Boolean
        ' bDatabaseExits carries success from step to step. Each later step runs only while it is
        ' True, and its final value becomes the function result.
        Dim bDatabaseExits As Boolean = False
        Dim sBiotinUpdatedStatus As String = ""
        Dim sCholinUpdatedStatus As String = ""
        Dim sQuery As String = ""
        ' The version is compared as a number, so a stored 9.4 enters the upgrade and 10 or 10.5
        ' skips it.
        Dim feedbank_version As Single = 0
        Dim dtable_dbinfo As DataTable = Nothing
        Dim drow_DBinfo As DataRow
        Dim aFilterArray() As DataRow
        Dim sCurrentDate As String = ""

        ' The result stays False until the last line, so any path that leaves early through the
        ' Catch reports failure.
        UpdateUserFeedbank_Biotin_Choline_Values = False
        Try

            With oDatbase
                If .OpenConnection = True Then
                    ' Prefixing "" turns a missing DBInfo row into an empty string, so an absent
                    ' flag reads the same as one not yet set.
                    sQuery = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("Biotin Updated", False)
                    sBiotinUpdatedStatus = "" & .ExecuteQuery(mCommonGlobals.CommandType.ExecuteScalar, sQuery)

                    sQuery = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("Cholin Updated", False)
                    sCholinUpdatedStatus = "" & .ExecuteQuery(mCommonGlobals.CommandType.ExecuteScalar, sQuery)

                    'If the current database is not having 10.0 values
                    sQuery = "SELECT Feedbank_Version FROM Feedbank_Properties"
                    ' The scalar is made a string first, so a missing value reaches
                    ' moGlobalGen.CSng1 as text rather than Nothing.
                    feedbank_version = moGlobalGen.CSng1("" & .ExecuteQuery(mCommonGlobals.CommandType.ExecuteScalar, sQuery))
                    ' A feedbank already at version 10 or above is left untouched and counts as
                    ' success, as set in the final Else branch.
                    If feedbank_version < 10 Then
                        ' UCase makes "true", "True" and "TRUE" all count as set. The values are
                        ' multiplied only when neither flag is set; if either flag is set, only
                        ' the version is raised.
                        If UCase(sBiotinUpdatedStatus) <> "TRUE" And UCase(sCholinUpdatedStatus) <> "TRUE" Then
                            ' The four updates, the version and the flags are kept or dropped
                            ' together, so a failed step leaves no value multiplied.
                            .BeginTrans()
                            'Updating Biotin Values
                            sQuery = "UPDATE Feeds_Chemical SET Biotin = Biotin * 10000"
                            ' The value returned by ExecuteQuery is ignored. Success is judged
                            ' only by ErrorMsg being empty afterwards, and every later step
                            ' follows the same pattern.
                            .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sQuery)
                            If .ErrorMsg = "" Then
                                bDatabaseExits = True
                            Else
                                bDatabaseExits = False
                            End If
                            If bDatabaseExits = True Then
                                ' Composite feeds get the same factor as plain feeds, so a Biotin
                                ' value of 0.5 becomes 5000 in both tables.
                                sQuery = "UPDATE CompositeFeeds_Chemical SET Biotin = Biotin * 10000"
                                .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sQuery)
                                If .ErrorMsg = "" Then
                                    bDatabaseExits = True
                                Else
                                    bDatabaseExits = False
                                End If
                            End If

                            'Updating Cholin Values
                            If bDatabaseExits = True Then
                                ' Choline is scaled only when both Biotin updates succeeded, so a
                                ' failure on Biotin leaves Choline alone before the rollback.
                                sQuery = "UPDATE Feeds_Chemical SET Choline = Choline * 10000"
                                .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sQuery)
                                If .ErrorMsg = "" Then
                                    bDatabaseExits = True
                                Else
                                    bDatabaseExits = False
                                End If
                            End If

                            If bDatabaseExits = True Then
                                sQuery = "UPDATE CompositeFeeds_Chemical SET Choline = Choline * 10000"
                                .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sQuery)
                                If .ErrorMsg = "" Then
                                    bDatabaseExits = True
                                Else
                                    bDatabaseExits = False
                                End If
                            End If

                            ' Updating Feedbank_Version
                            If bDatabaseExits = True Then
                                ' The version is raised before the flags are written. Once
                                ' committed, the early return for version 10 or above stops a
                                ' later run from multiplying the values again.
                                sQuery = "UPDATE Feedbank_Properties SET Feedbank_Version = 10"
                                .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sQuery)
                                If .ErrorMsg = "" Then
                                    bDatabaseExits = True
                                Else
                                    bDatabaseExits = False
                                End If
                            End If

                            If bDatabaseExits = True Then
                                'Fill Dbinfo data table
                                sQuery = "SELECT * FROM DBInfo"
                                ' The whole DBInfo table is loaded, so that the edited DBDate row
                                ' and the two new flag rows carry row states that GetChanges can
                                ' pick out.
                                dtable_dbinfo = .GetDataTableUsingDataReader(sQuery, "DBInfo")

                                'Update DBInfo table for Biotin and Choline and DBDate
                                If Not dtable_dbinfo Is Nothing Then
                                    If dtable_dbinfo.Rows.Count > 0 Then
                                        ' Only the first row whose DBKey is DBDate is changed. If
                                        ' none exists, no date is written but the flags are still
                                        ' added.
                                        aFilterArray = dtable_dbinfo.Select("DBKey=" & moGlobalGen.QuotedString("DBDate", False))
                                        If aFilterArray.Length > 0 Then
                                            ' CStr writes the date as text in the current
                                            ' culture's short format, with no time part.
                                            sCurrentDate = CStr(Now.Date)
                                            aFilterArray(0).Item("DBValue") = sCurrentDate
                                            aFilterArray = Nothing
                                        End If
                                    End If

                                    'DbInfo Table Entry for Biotin Update
                                    drow_DBinfo = dtable_dbinfo.NewRow
                                    drow_DBinfo.Item("DBKey") = "Biotin Updated"
                                    drow_DBinfo.Item("DBValue") = "True"
                                    dtable_dbinfo.Rows.Add(drow_DBinfo)
                                    drow_DBinfo = Nothing

                                    'DbInfo Table Entry for Cholin Update
                                    drow_DBinfo = dtable_dbinfo.NewRow
                                    drow_DBinfo.Item("DBKey") = "Cholin Updated"
                                    drow_DBinfo.Item("DBValue") = "True"
                                    dtable_dbinfo.Rows.Add(drow_DBinfo)
                                    drow_DBinfo = Nothing
                                End If
                                'Got Changes for DBinfo table and saved to database.
                                .Save_To_Database(dtable_dbinfo.GetChanges, sQuery)
                                If .ErrorMsg = "" Then
                                    bDatabaseExits = True
                                Else
                                    bDatabaseExits = False
                                    ' Only this step copies ErrorMsg into sErrorMsg, so a failure
                                    ' in one of the UPDATE steps returns False with sErrorMsg left
                                    ' as it was.
                                    sErrorMsg = .ErrorMsg
                                End If
                            End If
                            If bDatabaseExits = True Then
                                ' The commit's own result decides the return value, so a failed
                                ' commit still reports failure.
                                bDatabaseExits = .CommitTrans()
                            Else
                                ' The rollback undoes the multiplied values and the version
                                ' together, so the flags stay unset and the next check of this
                                ' feedbank retries the whole upgrade.
                                .RollbackTrans()
                            End If
                        Else
                            ' if the update is already performed Then update the feedbank version to 10
                            sQuery = "UPDATE Feedbank_Properties SET Feedbank_Version = 10"
                            ' Here the values are taken as already multiplied, so only the version
                            ' is raised, without a transaction.
                            .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sQuery)
                            ' If biotin and cholin values are already changed then update the Feedbank_Version in Feedbank_Property Table
                            If .ErrorMsg = "" Then
                                bDatabaseExits = True
                            Else
                                bDatabaseExits = False
                            End If
                            bDatabaseExits = True
                        End If
                    Else
                        bDatabaseExits = True
                    End If
                    ' The connection is closed on every path that opened it; the Catch closes it
                    ' as well.
                    .CloseConnection()
                Else
                    ' A failed open leaves the database untouched and passes its message back
                    ' through sErrorMsg for the caller's error box.
                    bDatabaseExits = False
                    sErrorMsg = .ErrorMsg
                End If
            End With
        Catch ex As Exception
            bDatabaseExits = False
            moException.HandleException(ex)
            ' oDatbase is the object passed in, so it is closed even when the exception came from
            ' inside the With block.
            oDatbase.CloseConnection()
        End Try

        ' The caller, ValidateUserFeedbank, accepts the feedbank only when this is True.
        UpdateUserFeedbank_Biotin_Choline_Values = bDatabaseExits

    End Function

#End Region

#Region "Form Load"

    ''' <summary>
    ''' InitializeCommonObjects runs before the Try, so an exception there is not handled by this
    ''' Catch.
    ''' </summary>
    Private Sub frmUserFeedbank_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeCommonObjects()
        Try
            '-SetFormProperties Sets form title, sets form lang strings, loads form settings
            SetFormProperties()
            ' mHandleFeedForm is shared with the master feedbank form, and this flag tells it
            ' which form is using it before any lists are filled.
            mHandleFeedForm.IsFormOpenedFrom_UserFeedbank = True
            LoadFromLanguageFile()
            '- LoadFromLanguageFile loads terms specific to this form from language specific resource file and assign English terms if resource file doesn't contain
            If mHandleFeedForm.FillFeedTypes(chklistFeedtype, moFeedTypes) Then
                If mHandleFeedForm.FillMills(chklistMill, moMills) Then
                    If mHandleFeedForm.AddTabsToFeedTabs(tabFeeds) Then
                        ' The version is reset to 0 before the grid columns are built by the
                        ' shared handler.
                        mHandleFeedForm.Feedbank_Version_UserFeedbank = 0
                        If mHandleFeedForm.AddColumnsToGrid(grdMasterFeeds, True) Then
                            mHandleFeedForm.SetButtons(btnSelectAll, btnUnSelectAll, btnSearch)
                            mHandleFeedForm.FillSearchInDBComboBox(cmbSearchIn, txtSearchFor, grpSearchInGrid)
                            mHandleFeedForm.FillSearchInGrdComboBox(cmbSearchInForGrid, txtSearchForInGrid, btnSearchInGrid, btnNext)
                            FillFeedbank()
                            AddColumnsToUserFeeedbankFeeds()
                            'Disabling Feedbank Security
                            btnDeleteFeedbank.Enabled = False
                            btnSave.Enabled = False
                            btnOpenFeedbankSettings.Enabled = False
                            btnSelectAll.Enabled = False
                            btnUnSelectAll.Enabled = False
                            grpSearchInGrid.Enabled = False
                            ' The extra handlers send the same events to mHandleFeedForm as well.
                            ' A click on a master grid cell, for example, reaches both
                            ' grdMasterFeeds_CellContentClick and HandleGridCellContenctClick.
                            mHandleFeedForm.AddHandlers()
                            AddHandler tabFeeds.SelectedIndexChanged, AddressOf mHandleFeedForm.HandleTabPageChanged
                            AddHandler btnSelectAll.Click, AddressOf mHandleFeedForm.CheckAllFeedsFromGrid
                            AddHandler btnUnSelectAll.Click, AddressOf mHandleFeedForm.UnCheckAllFeedsFromGrid
                            AddHandler grdMasterFeeds.CellContentClick, AddressOf mHandleFeedForm.HandleGridCellContenctClick
                            ' Permission level 2 hides the select column and the selection panel,
                            ' so master feeds can be viewed but not picked for transfer.
                            If gsPermissions(JALNENEXUserSecurity.Menu_UpdateJALNENEXUserFeedbank) = 2 Then
                                grdMasterFeeds.Columns(msSelect).Visible = False
                                pnlFeedSelection.Visible = False
                            End If
                        Else
                            MessageBox.Show(GetLangString(89) & vbNewLine & GetLangString(90), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Me.Close()
                        End If
                    Else
                        Me.Close()
                    End If
                Else
                    MessageBox.Show(GetLangString(91) & vbNewLine & GetLangString(90), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.Close()
                End If
            Else
                MessageBox.Show(GetLangString(92) & vbNewLine & GetLangString(90), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Close()
            End If
            ' This runs on every path, including the ones that already called Me.Close.
            SetFeedbankSecurity()
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "Click Events"

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' In selected-feeds mode, Transfer needs a checked master row and Save needs a pending change
    ''' in the user grid. With no feedbank checked, the user grid is emptied first.
    ''' </summary>
    Private Sub optSelectedFeeds_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSelectedFeeds.CheckedChanged
        Try
            If optSelectedFeeds.Checked = True Then
                If chkFeedbanks.CheckedItems.Count = 0 Then
                    grdSelectedFeeds.Rows.Clear()
                    btnSave.Enabled = False
                End If


                btnTransferToUserFB.Enabled = IsAnotherRowSelected()
                ' This overrides the False set just above, so Save reflects IsUserFeedbankChanged
                ' in every case.
                btnSave.Enabled = IsUserFeedbankChanged()

            Else
                ' Leaving this mode turns Save off; optFeedList_CheckedChanged then sets it from
                ' the feedbank selection.
                btnSave.Enabled = False
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' GetMasterFeedsData fills moMasterFeeds from the search filters, and SetDataToGrid then moves
    ''' it into grdMasterFeeds. If either step fails, the grid and buttons stay as they were.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim cmbColumn As DataGridViewComboBoxColumn = Nothing
        Try
            If GetMasterFeedsData() Then
                lblStatus.Text = ""
                If Not moMasterFeeds Is Nothing Then
                    If mHandleFeedForm.SetDataToGrid(moMasterFeeds, lblStatus, oStatusStrip) Then
                        ApplyColorSettings(grdMasterFeeds)
                        If grdMasterFeeds.RowCount > 0 Then
                            btnSelectAll.Enabled = True
                            ' Unselect stays off after a search until a row is checked, as handled
                            ' in grdMasterFeeds_CellContentClick.
                            btnUnSelectAll.Enabled = False
                            grpSearchInGrid.Enabled = True
                            txtSearchForInGrid.Enabled = True
                        Else
                            btnSelectAll.Enabled = False
                            btnUnSelectAll.Enabled = False
                            grpSearchInGrid.Enabled = False
                        End If
                        SetCounterStatus()
                    Else
                        '-Error during loading
                    End If
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Progress messages arrive while the search is still running. Refresh repaints the status
    ''' strip at once, since the busy UI thread would otherwise delay the paint.
    ''' </summary>
    Private Sub moMasterFeeds_DisplayMessage(ByVal sMessage As String) Handles moMasterFeeds.DisplayMessage
        lblStatus.Text = GetLangString(546) & sMessage
        oStatusStrip.Refresh()
    End Sub

    ''' <summary>
    ''' Column 0 is taken as the select checkbox. EditedFormattedValue gives the state just clicked,
    ''' because the cell's Value is not yet committed when CellContentClick fires.
    ''' </summary>
    Private Sub grdMasterFeeds_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdMasterFeeds.CellContentClick
        Dim isSelected As Boolean = False
        Try
            If e.RowIndex >= 0 Then
                If e.ColumnIndex = 0 Then
                    If grdMasterFeeds.Rows(e.RowIndex).Cells(e.ColumnIndex).EditedFormattedValue = True Then
                        btnSelectAll.Enabled = True
                        btnUnSelectAll.Enabled = True
                        btnTransferToUserFB.Enabled = True
                    Else
                        ' After an uncheck, Unselect and Transfer stay on only if some other row
                        ' is still checked.
                        isSelected = IsAnotherRowSelected()
                        btnUnSelectAll.Enabled = isSelected
                        btnTransferToUserFB.Enabled = isSelected
                    End If

                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The rows themselves are checked by CheckAllFeedsFromGrid, wired at load; here Transfer is
    ''' enabled only in selected-feeds mode.
    ''' </summary>
    Private Sub btnSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Try
            btnTransferToUserFB.Enabled = optSelectedFeeds.Checked
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The rows are unchecked by UnCheckAllFeedsFromGrid, wired at load, so nothing is left to
    ''' transfer.
    ''' </summary>
    Private Sub btnUnSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUnSelectAll.Click
        Try
            btnTransferToUserFB.Enabled = False
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' In feed-list mode, the whole list is saved, so the search and select controls are hidden or
    ''' disabled, and Save depends only on a feedbank being checked.
    ''' </summary>
    Private Sub optFeedList_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optFeedList.CheckedChanged
        Try
            If optFeedList.Checked = True Then
                btnTransferToUserFB.Enabled = False
                pnlSearchCriteria.Enabled = False
                grdMasterFeeds.Columns(msSelect).Visible = False
                pnlFeedSelection.Visible = False
                If chkFeedbanks.CheckedItems.Count > 0 Then
                    btnSave.Enabled = True
                Else
                    btnSave.Enabled = False
                End If
            Else
                ' Switching back restores the select column and panel, even for permission level
                ' 2, where the form load hid them.
                pnlFeedSelection.Visible = True
                pnlSearchCriteria.Enabled = True
                grdMasterFeeds.Columns(msSelect).Visible = True
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies each checked master row into grdSelectedFeeds, or refreshes the matching row already
    ''' there. Composites are copied only if IsCompositeExits confirms them for their mill and
    ''' source ID.
    ''' </summary>
    Private Sub btnTransferToUserFB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTransferToUserFB.Click
        Dim iRow As Integer = 0
        Dim iNewRows As Integer
        Dim drow As DataGridViewRow = Nothing
        Dim iFeedIndex As Integer = 0
        Dim iExistingRowIndex As Integer = 0
        Dim bIsMilexists As Boolean = False
        Dim objComposite As New LanriVex.cComposite_Master
        Dim iCompositeCount As Integer = 0
        Dim bCompositeExists As Boolean = False

        Try
            '-Checking if any feeds is already present in feedbank. If yes warning Message is displayed to user
            If IsFeedPresent() = True Then
                ' Only the first checked feedbank is named, since chkFeedbanks_ItemCheck keeps at
                ' most one checked. Answering No stops the transfer; despite its name,
                ' bIsMilexists means go ahead.
                If MessageBox.Show(GetLangString(648) & ":-" & chkFeedbanks.CheckedItems.Item(0) & vbNewLine & GetLangString(645), gsMessageBox_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    bIsMilexists = True
                Else
                    bIsMilexists = False
                End If
            Else
                bIsMilexists = True
            End If


            If bIsMilexists = True Then
                For iRow = 0 To grdMasterFeeds.RowCount - 1
                    If grdMasterFeeds.Rows(iRow).Cells(msSelect).FormattedValue = True Then
                        ' An empty or non-numeric index makes Integer.Parse throw, which ends the
                        ' whole loop in the Catch.
                        iFeedIndex = Integer.Parse("" & grdMasterFeeds.Rows(iRow).Cells(msFeedIndex).Value)

                        Dim Name, FeedType, CompSourceID, MillID As String

                        Name = "" & grdMasterFeeds.Rows(iRow).Cells(msFeedName).Value
                        CompSourceID = "" & grdMasterFeeds.Rows(iRow).Cells(msSourceID).Value
                        MillID = "" & grdMasterFeeds.Rows(iRow).Cells(msMill_ID).Value
                        FeedType = "" & grdMasterFeeds.Rows(iRow).Cells(msFeedType).Value


                        ' The type is compared with the literal "Composite", not with a language
                        ' string.
                        If FeedType = "Composite" Then
                            'Check if the composite is present at the mill level
                            If objComposite.IsCompositeExits(Name, MillID, CompSourceID) Then
                                bCompositeExists = True
                                iCompositeCount = iCompositeCount + 1
                                btnSave.Enabled = True
                            Else
                                bCompositeExists = False
                                MessageBox.Show(Name & " " & GetLangString(749) & " " & GetLangString(750), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                ' RefreshEdit makes the checkbox show the cleared value while the
                                ' cell may still be in edit.
                                grdMasterFeeds.Rows(iRow).Cells(msSelect).Value = False
                                grdMasterFeeds.RefreshEdit()
                                If iCompositeCount = 0 Then
                                    btnSave.Enabled = False
                                End If
                            End If
                        Else
                            'Enable save button if any ingredient if selected. 
                            btnSave.Enabled = True
                        End If

                        '------------------------------------------------------------------------------
                        'Added code to Handle Composite SourceId Concept
                        If (FeedType = "Composite" And bCompositeExists) Or FeedType <> "Composite" Then
                            ' IsFeedAlreadyAdded returns the matching row through
                            ' iExistingRowIndex. In that case the row is not duplicated; only its
                            ' mill ID is updated and it is marked as changed.
                            If IsFeedAlreadyAdded(iFeedIndex, iExistingRowIndex) = False Then
                                drow = New DataGridViewRow
                                ' Rows.Add returns the new row's index, and the row at that index
                                ' replaces the one made just above, so the cells are written into
                                ' the grid's own row.
                                iNewRows = grdSelectedFeeds.Rows.Add
                                drow = grdSelectedFeeds.Rows.Item(iNewRows)
                                drow.Cells(msFeedName).Value = grdMasterFeeds.Rows(iRow).Cells(msFeedName).Value
                                drow.Cells(msSourceID).Value = grdMasterFeeds.Rows(iRow).Cells(msSourceID).Value
                                drow.Cells(msFeedIndex).Value = grdMasterFeeds.Rows(iRow).Cells(msFeedIndex).Value
                                drow.Cells(msMill_ID).Value = grdMasterFeeds.Rows(iRow).Cells(msMill_ID).Value
                                ' "C" marks a row that still has to be saved; rows loaded from the
                                ' feedbank carry "O".
                                drow.Cells(msFeedStatus).Value = "C"
                            Else
                                grdSelectedFeeds.Rows(iExistingRowIndex).Cells(msMill_ID).Value = grdMasterFeeds.Rows(iRow).Cells(msMill_ID).Value
                                grdSelectedFeeds.Rows(iExistingRowIndex).Cells(msFeedStatus).Value = "C"
                                btnSave.Enabled = True
                            End If
                        End If

                    End If
                Next
                ApplyColorSettings(grdSelectedFeeds)
            End If
            ' This runs even when the user declined the warning, so the counter always reflects
            ' the master data.
            SetCounterStatus()
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "Feedbank Tab Click Events"

    ''' <summary>
    ''' Checking each item raises chkFeedbanks_ItemCheck, which unchecks the others and validates
    ''' and loads the new one. In the end only the last item that passes ValidateUserFeedbank stays
    ''' checked.
    ''' </summary>
    Private Sub btnSelectAllFeedbanks_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectAllFeedbanks.Click
        Dim nRow As Integer = 0
        Try
            btnDeleteFeedbank.Enabled = True
            For nRow = 0 To chkFeedbanks.Items.Count - 1
                chkFeedbanks.SetItemChecked(nRow, True)
            Next
            ' In selected-feeds mode, Save needs rows in the user grid; in feed-list mode, a
            ' checked feedbank is enough.
            If optSelectedFeeds.Checked Then
                If grdSelectedFeeds.RowCount > 0 Then
                    btnSave.Enabled = True
                End If
            Else
                btnSave.Enabled = True
            End If
            btnOpenFeedbankSettings.Enabled = True
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub btnUnSelectAllFeedbanks_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUnSelectAllFeedbanks.Click
        Dim nRow As Integer = 0
        Try
            btnDeleteFeedbank.Enabled = False
            ' Each uncheck raises chkFeedbanks_ItemCheck, which also clears the user grid.
            For nRow = 0 To chkFeedbanks.Items.Count - 1
                chkFeedbanks.SetItemChecked(nRow, False)
            Next
            btnOpenFeedbankSettings.Enabled = False
            btnSave.Enabled = False

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Keeps at most one feedbank checked. mbDataLoading is set around each SetItemChecked made by
    ''' code, because those calls raise this event again and would otherwise validate and load once
    ''' more.
    ''' </summary>
    Private Sub chkFeedbanks_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chkFeedbanks.ItemCheck
        Dim nRow As Integer
        Try
            If mbDataLoading = False Then
                ' Other items are unchecked before validation, so even a rejected check leaves no
                ' feedbank checked.
                If e.NewValue = CheckState.Checked Then
                    For nRow = 0 To chkFeedbanks.Items.Count - 1
                        If nRow <> e.Index Then
                            mbDataLoading = True
                            chkFeedbanks.SetItemChecked(nRow, False)
                            mbDataLoading = False
                        End If
                    Next
                    ' ValidateUserFeedbank may also upgrade the feedbank's Biotin and Choline
                    ' values.
                    If ValidateUserFeedbank(e.Index) Then
                        mbDataLoading = True
                        ' During ItemCheck, the item is not yet in CheckedItems. Checking it here
                        ' makes it visible to GetUserFeeds, which builds its list from
                        ' CheckedItems.
                        chkFeedbanks.SetItemChecked(e.Index, True)
                        mbDataLoading = False
                        btnUnSelectAllFeedbanks.Enabled = True
                        btnDeleteFeedbank.Enabled = True
                        btnOpenFeedbankSettings.Enabled = True
                        GetUserFeeds()
                    Else
                        ' Setting NewValue to Unchecked rejects the click, so a read-only or
                        ' failed feedbank never shows as checked.
                        e.NewValue = Windows.Forms.CheckState.Unchecked
                    End If
                Else
                    ' Unchecking the only checked feedbank empties the user grid and turns off
                    ' every action that needs one.
                    grdSelectedFeeds.Rows.Clear()
                    btnUnSelectAllFeedbanks.Enabled = False
                    btnDeleteFeedbank.Enabled = False
                    btnOpenFeedbankSettings.Enabled = False
                    btnSave.Enabled = False
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "Save/Close Button Click events"

    ''' <summary>
    ''' Builds a fresh cFeed_UserFeedBank, named after the checked feedbank. In selected-feeds mode
    ''' it checks every row before SaveFeeds runs; in feed-list mode it saves the list and reloads
    ''' the grid.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim nRow As Integer
        Dim nfeedIndex As Integer = 0
        Dim bAllValid As Boolean = False
        Dim dtable As DataTable = Nothing
        Dim drow As DataRow = Nothing

        Try
            ' With no feedbank checked, dtable stays Nothing and is passed on as such.
            If chkFeedbanks.CheckedItems.Count > 0 Then
                dtable = New DataTable
                dtable.Columns.Add(New DataColumn("Feedbank"))
                For nRow = 0 To chkFeedbanks.CheckedItems.Count - 1
                    drow = dtable.NewRow
                    drow.Item("Feedbank") = chkFeedbanks.CheckedItems(nRow).ToString
                    dtable.Rows.Add(drow)
                Next
            End If

            moUserFeedbankFeeds = New cFeed_UserFeedBank

            moUserFeedbankFeeds.FeedbanksToGetFeeds = dtable
            If optSelectedFeeds.Checked = True Then
                For nRow = 0 To grdSelectedFeeds.RowCount - 1
                    ' The cell value is converted implicitly; for a loaded row it is its position
                    ' in the user feedbank list, for a transferred row the master feed index.
                    nfeedIndex = grdSelectedFeeds.Rows(nRow).Cells(msFeedIndex).Value

                    ' Saving goes ahead only when no row fails ValidateSelectedFeeds and at least
                    ' one passes ValidateData. The first row missing a name or source ID stops the
                    ' loop, and an empty grid saves nothing.
                    If ValidateSelectedFeeds(nRow) Then
                        lblStatus.Text = GetLangString(630) & grdSelectedFeeds.Rows(nRow).Cells(msFeedName).Value
                        oStatusStrip.Refresh()
                        If ValidateData(nfeedIndex, nRow) Then
                            bAllValid = True
                        End If
                    Else
                        bAllValid = False
                        Exit For
                    End If
                Next
                If bAllValid Then
                    ' The log button appears only after a failed save and hides again after the
                    ' next one that succeeds.
                    If SaveFeeds() Then
                        btnShowLog.Visible = False
                        btnShowLog.Enabled = False
                    Else
                        btnShowLog.Visible = True
                        btnShowLog.Enabled = True
                    End If

                    ' The details are read back into the same object after the save.
                    moUserFeedbankFeeds.GetFeedDetails()
                End If
            Else
                moUserFeedbankFeeds.SaveFeedFromFeedList = True
                ' Here the result of SaveFeeds is not checked; GetUserFeeds reloads the grid from
                ' the feedbank either way.
                SaveFeeds()
                GetUserFeeds()
            End If
            SetCounterStatus()
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "Added Handlers and Routines"

    ''' <summary>
    ''' Sets each caption from the language strings by number, so every label follows the chosen
    ''' language.
    ''' </summary>
    Private Sub LoadFromLanguageFile()
        Me.Text = GetLangString(236)
        grpMasterFeeds.Text = GetLangString(950)
        lblFeedType.Text = GetLangString(4)
        lblMill.Text = GetLangString(93)
        grpSearch.Text = GetLangString(951)
        lblfilterIn.Text = GetLangString(952)
        lblFilterFor.Text = GetLangString(953)
        btnSearch.Text = GetLangString(957)
        grpFeedDetails.Text = GetLangString(488)
        grpSearchInGrid.Text = GetLangString(954)
        lblSearchIn.Text = GetLangString(955)
        lblSearchFor.Text = GetLangString(956)
        grpFeedbanks.Text = GetLangString(960)
        grpFeedSelection.Text = GetLangString(961)
        optFeedList.Text = GetLangString(962)
        optSelectedFeeds.Text = GetLangString(963)
        lblSelectedFeedbanks.Text = GetLangString(964)
    End Sub

    Private Sub SetCounterStatus()
        Try
            ' With no search run yet, moMasterFeeds is Nothing and the status text is left as it
            ' was.
            If moMasterFeeds IsNot Nothing Then
                ' The count is shown as the value plus one, so 4 displays "(5)".
                If moMasterFeeds.NoOfFeedsInMasterFeedBank >= 0 Then
                    lblStatus.Text = "    (" & (moMasterFeeds.NoOfFeedsInMasterFeedBank + 1) & ") " & GetLangString(72)
                Else
                    lblStatus.Text = "    " & GetLangString(71)
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Viewers of the user feedbanks (permission 2) get neither delete nor save.
    ''' </summary>
    Private Sub SetFeedbankSecurity()
        Try
            ' Hiding, rather than disabling, keeps other handlers that enable these buttons from
            ' bringing them back.
            If gsPermissions(JALNENEXUserSecurity.Menu_UpdateJALNENEXUserFeedbank) = 2 Then
                btnDeleteFeedbank.Visible = False
                btnSave.Visible = False
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A feedbank can be filled only when it is not read-only; its Biotin and Choline values are
    ''' brought up to version 10 first. iIndex is the position in chkFeedbanks, which FillFeedbank
    ''' fills in the order of GetFeedBanksDetails.
    ''' </summary>
    Private Function ValidateUserFeedbank(ByVal iIndex As Integer) As Boolean
        Dim oFeedbank As cFeedbank = Nothing
        Dim sErrorMsg As String = ""
        Dim bValid As Boolean = False
        Try
            oFeedbank = New cFeedbank
            ' The feedbank list is read fresh on every check, and its order must match
            ' chkFeedbanks for iIndex to pick the same feedbank.
            If oFeedbank.GetFeedBanksDetails(True) Then
                If oFeedbank.IsFeedbankReadOnly(iIndex) Then
                    MessageBox.Show(chkFeedbanks.Items(iIndex).ToString & ": " & GetLangString(156), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    ' The upgrade uses the connection object at the same index. Its result is the
                    ' validity, so a failed upgrade rejects the check.
                    bValid = UpdateUserFeedbank_Biotin_Choline_Values(oFeedbank.UserFeedbankConnectionObject(iIndex), sErrorMsg)
                    If Not bValid Then
                        MessageBox.Show(GetLangString(731) & vbNewLine & sErrorMsg, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
            Else
                MessageBox.Show(oFeedbank.ErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            bValid = False
            moException.HandleException(ex)
        Finally
            oFeedbank = Nothing
            ' Set in Finally, so an exception returns False.
            ValidateUserFeedbank = bValid
        End Try
    End Function

    ''' <summary>
    ''' Loads the feeds of the checked feedbank into the selected grid, each with status "O".
    ''' </summary>
    Private Sub GetUserFeeds()
        Dim dtable As DataTable = Nothing
        Dim nRow As Integer = 0
        Dim iNewRow As Integer = 0
        Try
            dtable = New DataTable
            dtable.Columns.Add(New DataColumn("Feedbank"))
            ' CheckedItems holds at most one feedbank here, but the table takes as many as are
            ' checked.
            For nRow = 0 To chkFeedbanks.CheckedItems.Count - 1
                dtable.Rows.Add(chkFeedbanks.CheckedItems(nRow).ToString)
            Next
            moUserFeedbankFeeds = New cFeed_UserFeedBank
            moUserFeedbankFeeds.FeedbanksToGetFeeds = dtable
            ' Rows are added with mbDataLoading set, so grdSelectedFeeds_CellValueChanged does not
            ' mark them "C" as their cells are filled.
            mbDataLoading = True
            grdSelectedFeeds.Rows.Clear()
            If moUserFeedbankFeeds.GetFeedDetails() Then
                For nRow = 0 To CInt(moUserFeedbankFeeds.NoOfFeedsInUserFeedBank) - 1
                    iNewRow = grdSelectedFeeds.Rows.Add()
                    With grdSelectedFeeds.Rows(iNewRow)
                        .Cells(msFeedName).Value = moUserFeedbankFeeds.FeedName(nRow)
                        .Cells(msSourceID).Value = moUserFeedbankFeeds.FeedSourceID(nRow)
                        ' The index is the row's position in moUserFeedbankFeeds' list, unlike
                        ' transferred rows, which carry the master grid's index.
                        .Cells(msFeedIndex).Value = nRow
                        .Cells(msMill_ID).Value = moUserFeedbankFeeds.FeedMillID(nRow)
                        .Cells(msFeedStatus).Value = "O"
                    End With
                Next
                ApplyColorSettings(grdSelectedFeeds)
            ElseIf moUserFeedbankFeeds.ErrorMessage <> "" Then
                MessageBox.Show(moUserFeedbankFeeds.ErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            ' Reset on both paths, and in the Catch, so later edits are tracked again.
            mbDataLoading = False
        Catch ex As Exception
            mbDataLoading = False
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A row can be saved only with a feed name and a source ID.
    ''' </summary>
    Private Function ValidateSelectedFeeds(ByVal iRow As Integer) As Boolean
        Dim bValid As Boolean = False
        Try
            ' The name is checked first, so a row missing both shows only the name message.
            ' Prefixing "" lets a Nothing cell read as empty.
            If ("" & grdSelectedFeeds.Rows(iRow).Cells(msFeedName).Value).Trim = "" Then
                MessageBox.Show(GetLangString(68), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ElseIf ("" & grdSelectedFeeds.Rows(iRow).Cells(msSourceID).Value).Trim = "" Then
                MessageBox.Show(GetLangString(69), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                bValid = True
            End If
        Catch ex As Exception
            bValid = False
            moException.HandleException(ex)
        Finally
            ValidateSelectedFeeds = bValid
        End Try
    End Function

    Private Sub frmUserFeedbank_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub

    Private Sub btnDeleteFeedbank_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDeleteFeedbank.Click
        Dim oFeedbank As cFeedbank = Nothing
        Dim nRow As Integer = 0
        Try
            ' One confirmation covers every checked feedbank. A failed delete is reported and the
            ' loop goes on with the next one.
            If MessageBox.Show(GetLangString(540), gsMessageBox_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                oFeedbank = New cFeedbank
                ' The registry row goes and the file moves to the backup folder.
                For nRow = 0 To chkFeedbanks.CheckedItems.Count - 1
                    If Not oFeedbank.DeleteUserFeedbank(chkFeedbanks.CheckedItems(nRow).ToString) Then
                        MessageBox.Show(oFeedbank.ErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Next
                ' The list is refilled and the user grid emptied, because the deleted feedbank's
                ' feeds no longer exist.
                FillFeedbank()
                grdSelectedFeeds.Rows.Clear()
                SetFeedBankSelectionStatus()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            oFeedbank = Nothing
        End Try
    End Sub

    Private Sub btnOpenFeedbankSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpenFeedbankSettings.Click
        Dim dtable As DataTable = Nothing
        Dim oSettings As frmEditFeedbankSettings = Nothing
        Dim nRow As Integer = 0
        Try
            dtable = New DataTable
            ' The settings form gets the checked feedbank names in a Feedbank_Name column.
            dtable.Columns.Add(New DataColumn("Feedbank_Name"))
            For nRow = 0 To chkFeedbanks.CheckedItems.Count - 1
                dtable.Rows.Add(chkFeedbanks.CheckedItems(nRow).ToString)
            Next
            oSettings = New frmEditFeedbankSettings
            oSettings.FeedbanksToDisplay = dtable
            ShowFormWithProperties(oSettings)
            ' The list is read again, since the settings may have changed what can be filled.
            FillFeedbank()
            grdSelectedFeeds.Rows.Clear()
            SetFeedBankSelectionStatus()
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub btnShowLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnShowLog.Click
        ' Shows the log of the object used by the last save; the button is visible only after a
        ' save that failed.
        moUserFeedbankFeeds.ShowLogFile()
    End Sub

    ''' <summary>
    ''' As in the master feedbank: All (100) checks or clears every type; Other (886) does so for
    ''' every type except All and composites (813); any other type clears All and the last item,
    ''' the composites. The grid then no longer matches the filter and is cleared.
    ''' </summary>
    Private Sub chklistFeedtype_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chklistFeedtype.SelectedIndexChanged
        Dim iFeedType As Integer = 0
        Dim bChecked As Boolean = False
        Try
            If chklistFeedtype.SelectedIndex >= 0 Then
                ' bChecked is the state the clicked item now has, and the clicked item decides
                ' which others follow it.
                bChecked = chklistFeedtype.GetItemChecked(chklistFeedtype.SelectedIndex)
                If chklistFeedtype.SelectedItem = GetLangString(100) Then
                    For iFeedType = 0 To chklistFeedtype.Items.Count - 1
                        chklistFeedtype.SetItemChecked(iFeedType, bChecked)
                    Next
                ElseIf chklistFeedtype.SelectedItem = GetLangString(886) Then
                    For iFeedType = 0 To chklistFeedtype.Items.Count - 1
                        If chklistFeedtype.Items(iFeedType).ToString <> GetLangString(100) And chklistFeedtype.Items(iFeedType).ToString <> GetLangString(813) Then
                            chklistFeedtype.SetItemChecked(iFeedType, bChecked)
                        ElseIf bChecked Then
                            chklistFeedtype.SetItemChecked(iFeedType, False)
                        End If
                    Next
                    ' Item 0 is assumed to be All, and it is cleared after Other.
                    chklistFeedtype.SetItemChecked(0, False)
                Else
                    chklistFeedtype.SetItemChecked(chklistFeedtype.Items.Count - 1, False)
                    chklistFeedtype.SetItemChecked(0, False)
                End If
            End If
            ' Runs for every selection, including one with no item selected, so a changed filter
            ' never leaves stale rows.
            mHandleFeedForm.ClearFeedFromGrid(sender, e)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Changing the mills or the search column also clears the grid, as in the master feedbank.
    ''' </summary>
    Private Sub chklistMill_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chklistMill.SelectedIndexChanged
        mHandleFeedForm.ClearFeedFromGrid(sender, e)
    End Sub

    Private Sub cmbSearchIn_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSearchIn.SelectedIndexChanged
        mHandleFeedForm.ClearFeedFromGrid(sender, e)
    End Sub

    ''' <summary>
    ''' A read-only cell hands the focus on to the row's select box. CurrentCell may not change
    ''' inside CellEnter, so the move waits until the event is over.
    ''' </summary>
    Private Sub grdMasterFeeds_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdMasterFeeds.CellEnter
        Try
            ' The jump happens only when the select column is visible, which is not the case in
            ' feed-list mode or for permission level 2.
            If grdMasterFeeds.Columns(e.ColumnIndex).ReadOnly And grdMasterFeeds.Columns(msSelect).Visible Then
                Me.BeginInvoke(New MethodInvoker(Sub() grdMasterFeeds.CurrentCell = grdMasterFeeds.Rows(e.RowIndex).Cells(msSelect)))
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub grdSelectedFeeds_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdSelectedFeeds.CellValueChanged
        Try
            ' The status column itself is skipped, or setting it would raise this event again.
            If Not mbDataLoading And e.RowIndex >= 0 And grdSelectedFeeds.Columns(e.ColumnIndex).Name <> msFeedStatus Then
                grdSelectedFeeds.Rows(e.RowIndex).Cells(msFeedStatus).Value = "C"
                ' The changed row is marked "C", and IsUserFeedbankChanged then decides whether
                ' Save is needed.
                btnSave.Enabled = IsUserFeedbankChanged()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' One question covers all the rows of one delete: miDeleteCounter counts down the rows still
    ''' to come and mbDeleteMessageAsk keeps the answer. A saved feed leaves the feedbank at once;
    ''' a row not yet saved ("C") only leaves the grid.
    ''' </summary>
    Private Sub grdSelectedFeeds_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles grdSelectedFeeds.UserDeletingRow
        Try
            ' When three rows are selected, the first call sets the counter to 3, asks and counts
            ' down to 2; the next two reuse the answer, and the last one brings it to 0, so the
            ' next delete asks again.
            If miDeleteCounter <= 0 Then
                miDeleteCounter = grdSelectedFeeds.SelectedRows.Count
                mbDeleteMessageAsk = (MessageBox.Show(GetLangString(70), gsMessageBox_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes)
            End If
            miDeleteCounter = miDeleteCounter - 1
            If Not mbDeleteMessageAsk Then
                e.Cancel = True
            ElseIf "" & e.Row.Cells(msFeedStatus).Value <> "C" Then
                ' DeleteFeed removes the feed from the feedbank straight away. If it fails, the
                ' deletion is cancelled and the row stays.
                e.Cancel = Not moUserFeedbankFeeds.DeleteFeed("" & e.Row.Cells(msFeedName).Value, "" & e.Row.Cells(msSourceID).Value, "" & e.Row.Cells(msMill_ID).Value)
            End If
            SetCounterStatus()
        Catch ex As Exception
            ' Any exception keeps the row, so the grid and the feedbank stay in step.
            e.Cancel = True
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The Delete key hands each selected row to grdSelectedFeeds_UserDeletingRow and takes out the
    ''' rows it lets go, as the grid does on .NET; Mono's grid removes them without raising the event.
    ''' </summary>
    Private Sub grdSelectedFeeds_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdSelectedFeeds.KeyDown
        Try
            ' Nothing is deleted unless mbAllowToDelete is set.
            If e.KeyCode = Keys.Delete And mbAllowToDelete Then
                ' ToList copies the selection first, because removing rows changes SelectedRows
                ' while the loop runs.
                For Each oRow As DataGridViewRow In grdSelectedFeeds.SelectedRows.Cast(Of DataGridViewRow).ToList
                    Dim oArgs As New DataGridViewRowCancelEventArgs(oRow)
                    grdSelectedFeeds_UserDeletingRow(sender, oArgs)
                    If Not oArgs.Cancel Then grdSelectedFeeds.Rows.Remove(oRow)
                Next
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Messages from the user feedbank object show with the same prefix as the master search, and
    ''' the strip repaints at once.
    ''' </summary>
    Private Sub moUserFeedbankFeeds_DisplayMessage(ByVal sMessage As String) Handles moUserFeedbankFeeds.DisplayMessage
        lblStatus.Text = GetLangString(546) & sMessage
        oStatusStrip.Refresh()
    End Sub

#End Region

End Class
