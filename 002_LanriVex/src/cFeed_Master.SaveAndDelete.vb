' Saves the master feedbank's feeds from in-memory tables to the database and deletes feeds from
' it. The header table moFeed_Header and the detail tables moFeed_Data1, moFeed_Data2,
' moFeed_Data3 and moFeed_DefaultJalnenex are shared by every method here. Their rows are matched
' to positions in muaMasterFeeds through a FeedIndex column. SaveFeedDetails works one feed at a
' time on the connection held by cInit.Database, under its own transaction. It writes the header
' row before the detail rows, and when a feed's detail rows are being replaced it first calls
' DeleteFeedChemicalCompDetails inside that same transaction. Composite rows are gathered during
' the loop and saved only after the connection is closed, while the delete methods update
' composites around calls to DeleteFeed and DeleteCompositeAsFeed.
Option Strict Off
Option Explicit On

Imports PriroZo

Partial Public Class cFeed_Master
    Inherits cFeed

    ''' <summary>
    ''' Saves every feed in muaMasterFeeds. New feeds get a header row and four detail rows. Edited
    ''' feeds have their detail rows replaced, unless only prices are imported. Unedited feeds with
    ''' a header row are not saved. Each feed commits or rolls back on its own, and composite tables
    ''' are updated only after the loop. The return value is False when any feed set to be saved
    ''' was rolled back, and True when no feed was set to be saved.
    ''' </summary>
    Public Function SaveFeedDetails() As Boolean
        ' Holds the outcome of the most recent save step and is not reset when a new feed starts,
        ' so a feed that is skipped leaves the previous feed's value in place.
        Dim bSaveSuccess As Boolean = False
        Dim sSelQuery As String = ""
        Dim iFeedCount As Integer = 0
        Dim bOpenConnectionSuccess As Boolean = False
        Dim rowFeedHeaderDetails As DataRow = Nothing
        Dim rowFeedData1Details As DataRow = Nothing
        Dim rowFeedData2Details As DataRow = Nothing
        Dim rowFeedData3Details As DataRow = Nothing
        Dim rowFeedDefAmountDetails As DataRow = Nothing

        Dim sFeedSeq As String = ""
        Dim rowsFeedHeader() As DataRow = Nothing
        Dim rowsFeedData1() As DataRow = Nothing
        Dim rowsFeedData2() As DataRow = Nothing
        Dim rowsFeedData3() As DataRow = Nothing
        Dim rowsDefAmounts() As DataRow = Nothing
        Dim bNoRowsinHeaderTable As Boolean = False
        Dim oDataTableForChanges As DataTable
        ' Tells Finally whether a transaction may still be open if an exception ends the method;
        ' it is set whenever BeginTrans returns True and cleared only once the loop has finished.
        Dim bPerformRollback As Boolean = False
        Dim bIsDataEnteredinFeedForm As Boolean = False
        Dim bIsFeedDataSetForUpdate As Boolean = False
        ' Becomes True as soon as any feed reaches the save block; after the loop it decides the
        ' result when no composite copy tables were built.
        Dim bIsAnyFeedSetForSave As Boolean = False
        ' Becomes False the first time a feed is rolled back, and it is ANDed into the result
        ' after the loop, so a single rolled-back feed makes the whole call return False.
        Dim bAllFeedsSaved As Boolean = True
        'Where condition to check if the record that user is trying to insert already exists
        Dim sWhereCondition As String = ""
        ' Both composite copy tables start as Nothing and are created together the first time an
        ' edited composite feed is met while mbSaveFeedAsComposite is set, so after the loop they
        ' are either both present or both Nothing.
        Dim oDataTableForCompositeTable As DataTable = Nothing
        Dim oDataTableForFeedComposites As DataTable = Nothing
        Dim bIsFeedAvailable As Boolean = False

        Try
            ' GetCloneTableForFeedsDeleted reads this setting when it first builds its table, so
            ' after a save that table is built without the msSource column.
            muSourceToGetFeeds = SourceForFeed.FromMasterFeedbank
            GetBlankDatatable()

            ' The default product type is looked up only while msDefaultProductType is still
            ' empty, so it is fetched once and then reused.
            If msDefaultProductType = "" Then
                GetDefaultProductType()
            End If

            With cInit.Database

                ' Everything below runs only when the connection opens; otherwise no feed is
                ' touched and the method returns the initial False.
                bOpenConnectionSuccess = .OpenConnection()
                If bOpenConnectionSuccess Then
                    If (cInit.Database.DatabaseType = DataSourceType.SQLServer) Then
                        If Not IsNothing(moFeed_Data3) Then
                            If (moFeed_Data3.Columns.Contains("Mill_ID1")) Then
                                'gets error without this code when deleting a composite bc it has a null value
                                moFeed_Data3.Columns("Mill_ID1").AllowDBNull = True
                            End If
                        End If
                    End If

                    ' The loop index is both the position in muaMasterFeeds and the FeedIndex
                    ' value used to find that feed's rows in every table. With no feeds the loop
                    ' is skipped, bIsAnyFeedSetForSave stays False, and the result becomes False
                    ' OrElse True, which is True.
                    For iFeedCount = 0 To muaMasterFeeds.Count - 1
                        ' The progress text is built from language strings 195 to 197, the
                        ' zero-based index, the feed count and the feed's name, so the first of
                        ' five feeds is shown with index 0 and count 5.
                        RaiseEvent DisplayMessage(GetLangString(195) & iFeedCount & Space(1) & GetLangString(196) & Space(1) & muaMasterFeeds.Count & GetLangString(197) & Me(iFeedCount))

                        ' Reset for every feed, because it decides both where the rows come from
                        ' and which tables get rows added after AssignDataTo_Header succeeds.
                        bNoRowsinHeaderTable = False

                        ' For iFeedCount = 3 the filter is "FeedIndex=3"; the same text is passed
                        ' to Select on all five in-memory tables.
                        sFeedSeq = "FeedIndex=" & iFeedCount
                        rowsFeedHeader = moFeed_Header.Select(sFeedSeq)

                        ' DataTable.Select returns an empty array when no row matches, so in
                        ' practice the Length check is what decides whether the feed is new.
                        If Not rowsFeedHeader Is Nothing Then
                            If rowsFeedHeader.Length > 0 Then
                                ' Only the first matching header row is used; any further rows
                                ' with the same FeedIndex are ignored.
                                rowFeedHeaderDetails = rowsFeedHeader(0)
                            Else
                                bNoRowsinHeaderTable = True
                            End If
                        Else
                            bNoRowsinHeaderTable = True
                        End If

                        If Not bNoRowsinHeaderTable Then
                            ' An existing feed is processed only when its bIsFeedEdited flag is
                            ' set; an unedited feed gets no transaction and never reaches the save
                            ' block.
                            If (muaMasterFeeds(iFeedCount).bIsFeedEdited = True) Then
                                ' If BeginTrans returns False the feed is still processed, but
                                ' bPerformRollback is left as it was.
                                If .BeginTrans() Then
                                    bPerformRollback = True
                                End If

                                ' Marks the feed for the save block even when only prices are
                                ' imported, in which case only the header changes are written.
                                bIsDataEnteredinFeedForm = True

                                ' When only prices are imported, the existing detail rows are kept
                                ' in both the database and memory, and no detail row is added to a
                                ' table later.
                                If (Not mbImportOnlyFeedPrices) Then
                                    'This will delete all the relevant rows from tables Feeds_Data_1,2 and 3
                                    'and Default_Jalnenex tables
                                    DeleteFeedChemicalCompDetails(rowFeedHeaderDetails)
                                    SetFlagForAllComponentsChanged(iFeedCount)
                                End If
                                ' This lookup runs after the delete step, so a row found here is
                                ' one that the name, source ID and mill ID delete did not remove;
                                ' otherwise a new row is built holding the feed's keys.
                                rowsFeedData1 = moFeed_Data1.Select(sFeedSeq)

                                If Not rowsFeedData1 Is Nothing Then
                                    If rowsFeedData1.Length > 0 Then
                                        rowFeedData1Details = rowsFeedData1(0)
                                    Else
                                        ' NewRow gives a detached row that joins the table only
                                        ' when it is added after AssignDataTo_Header succeeds; if
                                        ' that call fails, the row is simply dropped.
                                        rowFeedData1Details = moFeed_Data1.NewRow

                                        With rowFeedData1Details
                                            .Item(msFeedName) = Me(iFeedCount).Trim
                                            .Item(msSourceID) = FeedSourceID(iFeedCount).Trim
                                            .Item(msMill_ID) = FeedMillID(iFeedCount).Trim
                                            ' Only the Feeds_Data_1 row gets a last-update
                                            ' timestamp, and only on SQL Server and only when the
                                            ' column exists.
                                            If (cInit.Database.DatabaseType = DataSourceType.SQLServer) Then
                                                If (moFeed_Data1.Columns.Contains(msLastUpdateDate)) Then
                                                    .Item(msLastUpdateDate) = Date.Now
                                                End If
                                            End If
                                            ' The FeedIndex lets later Select calls, such as the
                                            ' lookup in moCompositeAsFeed, find this row by its
                                            ' position in muaMasterFeeds.
                                            .Item("FeedIndex") = iFeedCount
                                        End With
                                    End If
                                End If

                                ' Feeds_Data_2 follows the same rule as Feeds_Data_1, reusing the
                                ' row that is found or building a new one with the feed's keys,
                                ' but it sets no timestamp.
                                rowsFeedData2 = moFeed_Data2.Select(sFeedSeq)

                                If Not rowsFeedData2 Is Nothing Then
                                    If rowsFeedData2.Length > 0 Then
                                        rowFeedData2Details = rowsFeedData2(0)
                                    Else
                                        rowFeedData2Details = moFeed_Data2.NewRow

                                        With rowFeedData2Details
                                            .Item(msFeedName) = Me(iFeedCount).Trim
                                            .Item(msSourceID) = FeedSourceID(iFeedCount).Trim
                                            .Item(msMill_ID) = FeedMillID(iFeedCount).Trim
                                            .Item("FeedIndex") = iFeedCount
                                        End With
                                    End If
                                End If

                                ' Feeds_Data_3 uses the same reuse-or-create rule as the other two
                                ' data tables.
                                rowsFeedData3 = moFeed_Data3.Select(sFeedSeq)

                                If Not rowsFeedData3 Is Nothing Then
                                    If rowsFeedData3.Length > 0 Then
                                        rowFeedData3Details = rowsFeedData3(0)
                                    Else
                                        rowFeedData3Details = moFeed_Data3.NewRow

                                        With rowFeedData3Details
                                            .Item(msFeedName) = Me(iFeedCount).Trim
                                            .Item(msSourceID) = FeedSourceID(iFeedCount).Trim
                                            .Item(msMill_ID) = FeedMillID(iFeedCount).Trim
                                            .Item("FeedIndex") = iFeedCount
                                        End With
                                    End If
                                End If

                                ' Default_Jalnenex uses the same reuse-or-create rule as the data
                                ' tables, keyed by the same FeedIndex filter.
                                rowsDefAmounts = moFeed_DefaultJalnenex.Select(sFeedSeq)

                                If Not rowsDefAmounts Is Nothing Then
                                    If rowsDefAmounts.Length > 0 Then
                                        rowFeedDefAmountDetails = rowsDefAmounts(0)
                                    Else
                                        rowFeedDefAmountDetails = moFeed_DefaultJalnenex.NewRow

                                        With rowFeedDefAmountDetails
                                            .Item(msFeedName) = Me(iFeedCount).Trim
                                            .Item(msSourceID) = FeedSourceID(iFeedCount).Trim
                                            .Item(msMill_ID) = FeedMillID(iFeedCount).Trim
                                            .Item("FeedIndex") = iFeedCount
                                        End With
                                    End If
                                End If
                            Else
                                'means no data changed in feed details
                                bIsDataEnteredinFeedForm = False
                            End If

                        Else
                            '*****************'No Rows in Header table  **************
                            rowFeedHeaderDetails = moFeed_Header.NewRow

                            ' These rows are built even when the name is blank; in that case they
                            ' are never added to their tables and are discarded.
                            rowFeedData1Details = moFeed_Data1.NewRow

                            rowFeedData2Details = moFeed_Data2.NewRow

                            rowFeedData3Details = moFeed_Data3.NewRow

                            rowFeedDefAmountDetails = moFeed_DefaultJalnenex.NewRow

                            'when only Feed name is null then we will not update the composite table
                            If Me(iFeedCount).Trim <> "" Then
                                ' A new feed's header and detail rows are saved under one
                                ' transaction too, so a failed detail table rolls back its header.
                                If .BeginTrans() Then
                                    bPerformRollback = True
                                End If

                                ' The header row and all four detail rows get the same name,
                                ' source ID, mill ID and FeedIndex, which are the keys used by the
                                ' duplicate lookups and by DeleteFeedChemicalCompDetails.
                                With rowFeedHeaderDetails
                                    .Item(msFeedName) = Me(iFeedCount).Trim
                                    .Item(msSourceID) = FeedSourceID(iFeedCount).Trim
                                    .Item(msMill_ID) = FeedMillID(iFeedCount).Trim
                                    .Item("FeedIndex") = iFeedCount
                                End With

                                With rowFeedData1Details
                                    .Item(msFeedName) = Me(iFeedCount).Trim
                                    .Item(msSourceID) = FeedSourceID(iFeedCount).Trim
                                    .Item(msMill_ID) = FeedMillID(iFeedCount).Trim
                                    .Item("FeedIndex") = iFeedCount
                                End With

                                With rowFeedData2Details
                                    .Item(msFeedName) = Me(iFeedCount).Trim
                                    .Item(msSourceID) = FeedSourceID(iFeedCount).Trim
                                    .Item(msMill_ID) = FeedMillID(iFeedCount).Trim
                                    .Item("FeedIndex") = iFeedCount
                                End With

                                With rowFeedData3Details
                                    .Item(msFeedName) = Me(iFeedCount).Trim
                                    .Item(msSourceID) = FeedSourceID(iFeedCount).Trim
                                    .Item(msMill_ID) = FeedMillID(iFeedCount).Trim
                                    .Item("FeedIndex") = iFeedCount
                                End With

                                With rowFeedDefAmountDetails
                                    .Item(msFeedName) = Me(iFeedCount).Trim
                                    .Item(msSourceID) = FeedSourceID(iFeedCount).Trim
                                    .Item(msMill_ID) = FeedMillID(iFeedCount).Trim
                                    .Item("FeedIndex") = iFeedCount
                                End With
                                ' A new feed with a non-blank name always goes to the save block,
                                ' and all five of its rows are added there.
                                bIsDataEnteredinFeedForm = True
                            Else
                                ' A blank name means no transaction was started and nothing is
                                ' saved for this position.
                                bIsDataEnteredinFeedForm = False
                            End If
                        End If

                        ' Composite rows are queued before this feed is saved, so they are
                        ' gathered even if the feed is later rolled back. The type is matched by
                        ' exact text, and only edited feeds are considered.
                        If (FeedType(iFeedCount) = "Composite") Then
                            If muaMasterFeeds(iFeedCount).bIsFeedEdited = True Then
                                Dim rowDetail As DataRow = Nothing

                                'Save copied feed name in composite as feed
                                If mbSaveFeedAsComposite Then
                                    ' The copy tables are created only once per call, and that
                                    ' creation also replaces moMasterComposites with a new
                                    ' cComposite_Master. The second table is a Clone, so it has
                                    ' the same columns, including the two added here, but no rows.
                                    If oDataTableForFeedComposites Is Nothing Then
                                        moMasterComposites = New cComposite_Master
                                        oDataTableForFeedComposites = moMasterComposites.GetCloneTableForComposite
                                        'Add column FeedIndex
                                        oDataTableForFeedComposites.Columns.Add("FeedIndex", Type.GetType("System.Int32"))
                                        ' Rows below address columns by position: 0 is the name, 1
                                        ' the mill ID, 2 the source ID, 3 the feed index and 4
                                        ' this flag.
                                        oDataTableForFeedComposites.Columns.Add("AddComposite")

                                        oDataTableForCompositeTable = oDataTableForFeedComposites.Clone()
                                    Else
                                    End If

                                    rowDetail = oDataTableForFeedComposites.NewRow

                                    With rowDetail
                                        ' When iCopiedFeedIndex equals the feed's own index, the
                                        ' row takes the values from the feed's header row and is
                                        ' flagged "F". Otherwise it takes the name and IDs of the
                                        ' feed it was copied from and is flagged "T". For example,
                                        ' feed 4 copied from feed 1 gives feed 1's name, flag "T"
                                        ' and index 4.
                                        If iFeedCount = muaMasterFeeds(iFeedCount).iCopiedFeedIndex Then
                                            .Item(0) = If(rowFeedHeaderDetails(msFeedName).ToString.Trim, "")
                                            .Item(1) = If(rowFeedHeaderDetails(msMill_ID).ToString.Trim, "")
                                            .Item(2) = If(rowFeedHeaderDetails(msSourceID).ToString.Trim, "")
                                            .Item(4) = "F"
                                        Else
                                            'Update the new composite name since a copy operation is done on existing composite
                                            .Item(0) = Me(muaMasterFeeds(iFeedCount).iCopiedFeedIndex).Trim
                                            .Item(1) = FeedMillID(muaMasterFeeds(iFeedCount).iCopiedFeedIndex).Trim
                                            .Item(2) = FeedSourceID(muaMasterFeeds(iFeedCount).iCopiedFeedIndex).Trim
                                            .Item(4) = "T"
                                        End If
                                        'to be used in cComposite_Master
                                        .Item(3) = iFeedCount
                                    End With
                                    oDataTableForFeedComposites.Rows.Add(rowDetail)

                                    ' The second table holds the values currently on screen for
                                    ' the same feed index, at the same positions, so the two rows
                                    ' can be matched through position 3.
                                    rowDetail = oDataTableForCompositeTable.NewRow

                                    With rowDetail
                                        'If feed name is changed then update name in master composite table
                                        .Item(0) = Me(iFeedCount).Trim
                                        .Item(1) = FeedMillID(iFeedCount).Trim
                                        .Item(2) = FeedSourceID(iFeedCount).Trim
                                        .Item(3) = iFeedCount
                                    End With
                                    oDataTableForCompositeTable.Rows.Add(rowDetail)
                                End If
                            End If
                        End If

                        ' This block is reached for edited feeds that already have a header row
                        ' and for new feeds with a non-blank name.
                        If bIsDataEnteredinFeedForm Then
                            bIsAnyFeedSetForSave = True
                            ' moMasterFeedChanged is created as a copy of the header table's
                            ' columns only on first use. It is not cleared here, so merged header
                            ' changes build up across calls.
                            If moMasterFeedChanged Is Nothing Then
                                moMasterFeedChanged = moFeed_Header.Clone()
                            End If
                            ' Rows are attached to their tables only when AssignDataTo_Header
                            ' succeeds. Otherwise the new rows built above are discarded, what
                            ' was begun for this feed is rolled back and nothing is saved for it.
                            If AssignDataTo_Header(rowFeedHeaderDetails, iFeedCount) Then
                                'This will update the details if feed data entered / changed in UI by the user
                                bSaveSuccess = UpdateDataFromDatatable(rowFeedData1Details, rowFeedData2Details, _
                                                          rowFeedData3Details, rowFeedDefAmountDetails, iFeedCount)
                                ' From here the feed goes through the database save steps, and it
                                ' ends with either a commit or a rollback.
                                bIsFeedDataSetForUpdate = True
                                ' For a new feed all five rows are added. For an existing feed the
                                ' header row is already in its table, so only the detail rows are
                                ' added, and only when the full feed is being replaced.
                                If (bNoRowsinHeaderTable) Then
                                    moFeed_Header.Rows.Add(rowFeedHeaderDetails)
                                    moFeed_Data1.Rows.Add(rowFeedData1Details)
                                    moFeed_Data2.Rows.Add(rowFeedData2Details)
                                    moFeed_Data3.Rows.Add(rowFeedData3Details)
                                    moFeed_DefaultJalnenex.Rows.Add(rowFeedDefAmountDetails)

                                Else
                                    If (Not mbImportOnlyFeedPrices) Then
                                        moFeed_Data1.Rows.Add(rowFeedData1Details)
                                        moFeed_Data2.Rows.Add(rowFeedData2Details)
                                        moFeed_Data3.Rows.Add(rowFeedData3Details)
                                        moFeed_DefaultJalnenex.Rows.Add(rowFeedDefAmountDetails)
                                    End If
                                End If
                            Else
                                ' When AssignDataTo_Header fails, this feed's transaction is
                                ' rolled back and pending header changes are rejected. No detail
                                ' row was added, so the detail tables need no RejectChanges.
                                bIsFeedDataSetForUpdate = False
                                bSaveSuccess = False
                                bAllFeedsSaved = False
                                .RollbackTrans()
                                moFeed_Header.RejectChanges()
                            End If
                        Else
                            bIsFeedDataSetForUpdate = False
                        End If

                        ' The header table is saved first, then the detail tables in a fixed
                        ' order: Feeds_Data_1, Feeds_Data_2, Feeds_Data_3 and Default_Jalnenex.
                        If (bIsFeedDataSetForUpdate) Then
                            ' GetChanges returns only added, changed or deleted rows, or Nothing
                            ' when there are none. Each earlier feed ended with AcceptChanges or
                            ' RejectChanges, so the pending rows are normally this feed's alone.
                            oDataTableForChanges = moFeed_Header.GetChanges
                            If Not oDataTableForChanges Is Nothing Then
                                If (oDataTableForChanges.Rows.Count() > 0) Then
                                    'But  changes for feed header table to be saved first bc it is required when saving Feed Data 1 table , Feed data 2 and 3 tables
                                    bSaveSuccess = .Save_To_Database(oDataTableForChanges, "SELECT * FROM feeds")

                                    'to keep track of edited data in header table that is required when updating the grid view
                                    moMasterFeedChanged.Merge(oDataTableForChanges.Copy)
                                End If
                            End If


                            ' When only prices are imported, the result of the header save alone
                            ' decides whether the feed commits.
                            If (Not mbImportOnlyFeedPrices) Then

                                ' A failed earlier step does not end the save. The feed is looked
                                ' up in Feeds_Data_1 by name, source ID and mill ID; if a row
                                ' already exists it counts as a duplicate and the failure stands,
                                ' otherwise the pending rows are saved anyway. The same rule
                                ' repeats for Feeds_Data_2, Feeds_Data_3 and Default_Jalnenex.
                                If (bSaveSuccess) Then
                                    oDataTableForChanges = moFeed_Data1.GetChanges
                                    If Not oDataTableForChanges Is Nothing Then
                                        If (oDataTableForChanges.Rows.Count() > 0) Then
                                            'save the changes to db
                                            bSaveSuccess = .Save_To_Database(oDataTableForChanges, "SELECT * FROM Feeds_Data_1")
                                        End If
                                    End If
                                Else
                                    ' The lookup keys come from the screen values, not from the
                                    ' stored header row, so a renamed feed is checked under its
                                    ' new name.
                                    sWhereCondition = " WHERE Name=" & moGlobalGen.QuotedString(Me(iFeedCount).Trim(), False) & " AND SourceID= " & moGlobalGen.QuotedString(FeedSourceID(iFeedCount).Trim(), False) & _
                                    " AND Mill_ID=" & moGlobalGen.QuotedString(FeedMillID(iFeedCount).Trim(), False)

                                    bIsFeedAvailable = IsFeedsAvailableInTables(sWhereCondition, 0, msTable_Feeds_Data1)

                                    If bIsFeedAvailable Then
                                        bSaveSuccess = False
                                    Else
                                        oDataTableForChanges = moFeed_Data1.GetChanges
                                        If Not oDataTableForChanges Is Nothing Then
                                            If (oDataTableForChanges.Rows.Count() > 0) Then
                                                'save the changes to db
                                                bSaveSuccess = .Save_To_Database(oDataTableForChanges, "SELECT * FROM Feeds_Data_1")
                                            End If
                                        End If
                                    End If

                                End If

                                ' Each table's step reads the value left by the one before it. For
                                ' example, if the header save returns False and Feeds_Data_1 has
                                ' no matching row, its pending rows are saved, True is returned,
                                ' and Feeds_Data_2 then takes the normal path.
                                If (bSaveSuccess) Then
                                    oDataTableForChanges = moFeed_Data2.GetChanges
                                    If Not oDataTableForChanges Is Nothing Then
                                        If (oDataTableForChanges.Rows.Count() > 0) Then
                                            'save the changes to db
                                            bSaveSuccess = .Save_To_Database(oDataTableForChanges, "SELECT * FROM Feeds_Data_2")
                                        End If
                                    End If
                                Else
                                    sWhereCondition = " WHERE Name=" & moGlobalGen.QuotedString(Me(iFeedCount).Trim(), False) & " AND SourceID= " & moGlobalGen.QuotedString(FeedSourceID(iFeedCount).Trim(), False) & _
                                    " AND Mill_ID=" & moGlobalGen.QuotedString(FeedMillID(iFeedCount).Trim(), False)

                                    bIsFeedAvailable = IsFeedsAvailableInTables(sWhereCondition, 0, msTable_Feeds_Data2)

                                    If bIsFeedAvailable Then
                                        bSaveSuccess = False
                                    Else
                                        oDataTableForChanges = moFeed_Data2.GetChanges
                                        If Not oDataTableForChanges Is Nothing Then
                                            If (oDataTableForChanges.Rows.Count() > 0) Then
                                                'save the changes to db
                                                bSaveSuccess = .Save_To_Database(oDataTableForChanges, "SELECT * FROM Feeds_Data_2")
                                            End If
                                        End If
                                    End If

                                End If

                                ' Feeds_Data_3 follows the same rule, using msTable_Feeds_Data3
                                ' for the lookup.
                                If (bSaveSuccess) Then
                                    oDataTableForChanges = moFeed_Data3.GetChanges
                                    If Not oDataTableForChanges Is Nothing Then
                                        If (oDataTableForChanges.Rows.Count() > 0) Then
                                            'save the changes to db
                                            bSaveSuccess = .Save_To_Database(oDataTableForChanges, "SELECT * FROM Feeds_Data_3")
                                        End If
                                    End If
                                Else
                                    sWhereCondition = " WHERE Name=" & moGlobalGen.QuotedString(Me(iFeedCount).Trim(), False) & " AND SourceID= " & moGlobalGen.QuotedString(FeedSourceID(iFeedCount).Trim(), False) & _
                                    " AND Mill_ID=" & moGlobalGen.QuotedString(FeedMillID(iFeedCount).Trim(), False)

                                    bIsFeedAvailable = IsFeedsAvailableInTables(sWhereCondition, 0, msTable_Feeds_Data3)

                                    If bIsFeedAvailable Then
                                        bSaveSuccess = False
                                    Else
                                        oDataTableForChanges = moFeed_Data3.GetChanges
                                        If Not oDataTableForChanges Is Nothing Then
                                            If (oDataTableForChanges.Rows.Count() > 0) Then
                                                'save the changes to db
                                                bSaveSuccess = .Save_To_Database(oDataTableForChanges, "SELECT * FROM Feeds_Data_3")
                                            End If
                                        End If
                                    End If
                                End If

                                ' Default_Jalnenex is checked last, and its lookup uses the table
                                ' name held in msTable_Feeds_DefAmounts.
                                If (bSaveSuccess) Then
                                    oDataTableForChanges = moFeed_DefaultJalnenex.GetChanges
                                    If Not oDataTableForChanges Is Nothing Then
                                        If (oDataTableForChanges.Rows.Count() > 0) Then
                                            bSaveSuccess = .Save_To_Database(oDataTableForChanges, "SELECT * FROM Default_Jalnenex")
                                        End If
                                    End If
                                Else
                                    sWhereCondition = " WHERE Name=" & moGlobalGen.QuotedString(Me(iFeedCount).Trim(), False) & " AND SourceID= " & moGlobalGen.QuotedString(FeedSourceID(iFeedCount).Trim(), False) & _
                                    " AND Mill_ID=" & moGlobalGen.QuotedString(FeedMillID(iFeedCount).Trim(), False)

                                    bIsFeedAvailable = IsFeedsAvailableInTables(sWhereCondition, 0, msTable_Feeds_DefAmounts)

                                    If bIsFeedAvailable Then
                                        bSaveSuccess = False
                                    Else
                                        oDataTableForChanges = moFeed_DefaultJalnenex.GetChanges
                                        If Not oDataTableForChanges Is Nothing Then
                                            If (oDataTableForChanges.Rows.Count() > 0) Then
                                                'save the changes to db
                                                bSaveSuccess = .Save_To_Database(oDataTableForChanges, "SELECT * FROM Default_Jalnenex")
                                            End If
                                        End If
                                    End If
                                End If

                            End If

                            ' Only the value left by the last step decides the commit, so an
                            ' earlier False that a later step replaced with True still commits.
                            If bSaveSuccess Then
                                'Commit, accept changes and save data to log after all the changes have been done
                                .CommitTrans()
                                'log the changes made to the master feedbank in UserLog
                                cInit.UserLog.AddChangedFileToLog(gsMasterFeedbank)

                                ' AcceptChanges is called after the commit so that this feed's
                                ' rows stop appearing in GetChanges for the next feed. The detail
                                ' tables are included only when they were part of the save.
                                moFeed_Header.AcceptChanges()
                                If (Not mbImportOnlyFeedPrices) Then
                                    moFeed_Data1.AcceptChanges()
                                    moFeed_Data2.AcceptChanges()
                                    moFeed_Data3.AcceptChanges()
                                    moFeed_DefaultJalnenex.AcceptChanges()


                                End If
                                ' For each committed feed, when moCompositeAsFeed exists, one row
                                ' is queued in moCompositeToUpdate, which is created on first use
                                ' as a copy of moCompositeAsFeed's columns.
                                If moCompositeAsFeed IsNot Nothing Then
                                    Dim rowCompositeToUpdate As DataRow
                                    If moCompositeToUpdate Is Nothing Then
                                        moCompositeToUpdate = moCompositeAsFeed.Clone()
                                    End If
                                    rowCompositeToUpdate = moCompositeToUpdate.NewRow
                                    'only need feed name, Mill id and source id details
                                    Dim rowCompositeAsFeed As DataRow() = moCompositeAsFeed.Select("FeedIndex=" & iFeedCount)
                                    If (Not rowCompositeAsFeed Is Nothing) Then
                                        If (rowCompositeAsFeed.Length > 0) Then
                                            With rowCompositeToUpdate
                                                .Item(0) = rowCompositeAsFeed(0).Item(0).ToString.Trim
                                                .Item(2) = rowCompositeAsFeed(0).Item(2).ToString.Trim
                                                .Item(1) = rowCompositeAsFeed(0).Item(1).ToString.Trim
                                                .Item("FeedName") = rowCompositeAsFeed(0).Item(0).ToString.Trim
                                                .Item("FeedMill_ID") = rowCompositeAsFeed(0).Item(2).ToString.Trim
                                                .Item("FeedSourceID") = rowCompositeAsFeed(0).Item(1).ToString.Trim
                                                .Item(msTAG_ID) = TAG_ID(iFeedCount).Trim
                                                .Item(msALT_ID_1) = ALT_ID_1(iFeedCount).Trim
                                                .Item(msALT_ID_2) = ALT_ID_2(iFeedCount).Trim
                                                .Item(msALT_ID_3) = ALT_ID_3(iFeedCount).Trim
                                                .Item(msALT_ID_4) = ALT_ID_4(iFeedCount).Trim
                                                .Item(msProduct_Type) = ProductType(iFeedCount).Trim
                                            End With
                                        Else
                                            'save the details entered in the screen
                                            With rowCompositeToUpdate
                                                ' No moCompositeAsFeed row has this FeedIndex, so
                                                ' the values entered on screen are used.
                                                .Item(0) = Me(iFeedCount).Trim
                                                .Item(2) = FeedMillID(iFeedCount).Trim
                                                .Item(1) = FeedSourceID(iFeedCount).Trim
                                                .Item("FeedName") = Me(iFeedCount).Trim
                                                .Item("FeedMill_ID") = FeedMillID(iFeedCount).Trim
                                                .Item("FeedSourceID") = FeedSourceID(iFeedCount).Trim
                                                .Item(msTAG_ID) = TAG_ID(iFeedCount).Trim
                                                .Item(msALT_ID_1) = ALT_ID_1(iFeedCount).Trim
                                                .Item(msALT_ID_2) = ALT_ID_2(iFeedCount).Trim
                                                .Item(msALT_ID_3) = ALT_ID_3(iFeedCount).Trim
                                                .Item(msALT_ID_4) = ALT_ID_4(iFeedCount).Trim
                                                .Item(msProduct_Type) = ProductType(iFeedCount).Trim
                                            End With
                                        End If

                                    Else
                                        'save the details entered in the screen
                                        With rowCompositeToUpdate
                                            ' Same values as the branch above, used when Select
                                            ' returns Nothing.
                                            .Item(0) = Me(iFeedCount).Trim
                                            .Item(2) = FeedMillID(iFeedCount).Trim
                                            .Item(1) = FeedSourceID(iFeedCount).Trim
                                            .Item("FeedName") = Me(iFeedCount).Trim
                                            .Item("FeedMill_ID") = FeedMillID(iFeedCount).Trim
                                            .Item("FeedSourceID") = FeedSourceID(iFeedCount).Trim
                                            .Item(msTAG_ID) = TAG_ID(iFeedCount).Trim
                                            .Item(msALT_ID_1) = ALT_ID_1(iFeedCount).Trim
                                            .Item(msALT_ID_2) = ALT_ID_2(iFeedCount).Trim
                                            .Item(msALT_ID_3) = ALT_ID_3(iFeedCount).Trim
                                            .Item(msALT_ID_4) = ALT_ID_4(iFeedCount).Trim
                                            .Item(msProduct_Type) = ProductType(iFeedCount).Trim
                                        End With
                                    End If
                                    ' On SQL Server, positions 3 to 5 always take the screen name,
                                    ' source ID and mill ID, whichever branch filled positions 0
                                    ' to 2.
                                    If (cInit.Database.DatabaseType = DataSourceType.SQLServer) Then
                                        rowCompositeToUpdate.Item(3) = Me(iFeedCount).Trim
                                        rowCompositeToUpdate.Item(4) = FeedSourceID(iFeedCount).Trim
                                        rowCompositeToUpdate.Item(5) = FeedMillID(iFeedCount).Trim
                                    End If
                                    moCompositeToUpdate.Rows.Add(rowCompositeToUpdate)
                                End If

                            Else
                                ' Any failed step undoes the whole feed: the database transaction
                                ' is rolled back, and RejectChanges removes rows added in memory
                                ' and restores the ones that were changed. The loop then carries
                                ' on with the next feed.
                                msErrorMessage = GetLangString(46)
                                bAllFeedsSaved = False
                                'something went wrong in saving data
                                .RollbackTrans()
                                moFeed_Header.RejectChanges()
                                moFeed_Data1.RejectChanges()
                                moFeed_Data2.RejectChanges()
                                moFeed_Data3.RejectChanges()
                                moFeed_DefaultJalnenex.RejectChanges()
                            End If
                        End If
                    Next

                    ' The connection is closed before composites are updated. Clearing both flags
                    ' stops Finally from rolling back or closing a second time.
                    .CloseConnection()
                    bOpenConnectionSuccess = False
                    bPerformRollback = False
                    UpdateCompositesFromFeeds()

                    ' And evaluates both operands, which does no harm here because each one is
                    ' only a Nothing check.
                    If oDataTableForFeedComposites IsNot Nothing And oDataTableForCompositeTable IsNot Nothing Then
                        'while cloning in another function, instance variables like moCompositeAsFeed are being changed
                        'to new table, this is affecting saving them back to CompositesDB "by Reference". Therefore passing these
                        'tables here as a parameter to save the Composites table correctly
                        SaveComposites(oDataTableForFeedComposites, oDataTableForCompositeTable, False)
                    Else
                        ' Without composite copy tables the result stays the last saved feed's,
                        ' and is True only when no feed was set to be saved.
                        bSaveSuccess = bSaveSuccess OrElse Not bIsAnyFeedSetForSave
                    End If
                    ' A feed rolled back above leaves the result False, though the feeds after it
                    ' were committed.
                    bSaveSuccess = bSaveSuccess AndAlso bAllFeedsSaved
                    .OpenConnection()
                    If (mbSaveFeedAsComposite) AndAlso (Not moCompositeAsFeed Is Nothing) Then
                        If (moCompositeAsFeed.Rows.Count > 0) Then
                            'stop saving as composite from masterfeedbank
                        End If
                    End If
                    .CloseConnection()
                    bOpenConnectionSuccess = False
                End If

            End With

        Catch ex As Exception
            ' Any exception sets error message 46 and a False result; Finally then rolls back and
            ' closes if the connection is still marked open.
            msErrorMessage = GetLangString(46)

            bSaveSuccess = False
            moException.HandleException(ex)
        Finally
            ' rowFeedData3Details and rowsFeedData3 are not cleared here.
            rowFeedHeaderDetails = Nothing
            rowFeedData1Details = Nothing
            rowFeedData2Details = Nothing
            rowFeedDefAmountDetails = Nothing
            rowsFeedHeader = Nothing
            rowsFeedData1 = Nothing
            rowsFeedData2 = Nothing
            rowsDefAmounts = Nothing
            oDataTableForChanges = Nothing
            oDataTableForCompositeTable = Nothing
            oDataTableForFeedComposites = Nothing
            RaiseEvent DisplayMessage("")
            ' The connection is still marked open only when an exception left the loop before the
            ' flags were cleared, and in that case any transaction started for the current feed is
            ' rolled back.
            If bOpenConnectionSuccess Then
                If bPerformRollback Then
                    cInit.Database.RollbackTrans()
                End If
                cInit.Database.CloseConnection()
            End If

            ' The result is assigned in Finally, so every path, including the Catch, returns the
            ' final value of bSaveSuccess.
            SaveFeedDetails = bSaveSuccess

        End Try
    End Function

    'Returns the mill ids of a feed as a comma separated list and the number of mills found
    Friend Function GetFeedMill(ByVal sFeedName As String, ByVal sSourceID As String, ByRef iFeedCounter As Integer) As String
        Dim bFeedFound As Boolean = False
        Dim sSelQuery As String = ""
        Dim bOpenConnectionSuccess As Boolean = False
        Dim iCount As Integer = 0
        Dim oDataTableFeeds As DataTable
        Dim sMillIDs As String = ""
        Dim iRowCount As Integer = 0

        Try
            With cInit.Database
                ' The connection flag only controls closing in Finally; the query below is issued
                ' whether or not the connection opened.
                bOpenConnectionSuccess = .OpenConnection()
                ' The filter uses the name and source ID only, so each row returned is one mill's
                ' version of the feed.
                sSelQuery = " SELECT * FROM Feeds WHERE Name =" & moGlobalGen.QuotedString(sFeedName, False) & " AND SOurceID= " & moGlobalGen.QuotedString(sSourceID, False)
                oDataTableFeeds = .GetDataTableUsingDataReader(sSelQuery, msTable_Feeds)
                If Not oDataTableFeeds Is Nothing Then
                    ' One row gives just that mill ID. Several rows are joined with commas in the
                    ' order returned, so mills M1 and M2 give "M1,M2" with a count of 2. No rows
                    ' gives "" and a count of 0.
                    If oDataTableFeeds.Rows.Count = 1 Then
                        bFeedFound = True
                        sMillIDs = "" & oDataTableFeeds.Rows(0)(msMill_ID)
                    Else
                        For iRowCount = 0 To oDataTableFeeds.Rows.Count - 1
                            If iRowCount = 0 Then
                                sMillIDs = "" & oDataTableFeeds.Rows(0)(msMill_ID)
                            Else
                                sMillIDs = sMillIDs & "," & oDataTableFeeds.Rows(iRowCount)(msMill_ID)
                            End If
                        Next
                    End If
                    ' The ByRef count is set only when a table came back; otherwise the caller's
                    ' value is left unchanged.
                    iFeedCounter = oDataTableFeeds.Rows.Count
                End If
            End With
        Catch ex As Exception
            bFeedFound = False
            moException.HandleException(ex)
        Finally
            If bOpenConnectionSuccess Then
                cInit.Database.CloseConnection()
                bOpenConnectionSuccess = False
            End If
            oDataTableFeeds = Nothing
            ' Set in Finally, so after an exception the caller gets whatever list had been built
            ' so far.
            GetFeedMill = sMillIDs
        End Try
    End Function

    'Deletes all the relevant rows from tables Feeds_Data_1,2 and 3 and Default_Jalnenex tables
    Private Function DeleteFeedChemicalCompDetails(ByVal oDtRow As DataRow) As Boolean
        Dim bDeleteSuccess As Boolean = False
        Dim sDeleteQuery As String = ""
        Dim sWhereCondition As String = ""
        Dim sFeedName As String = ""
        Dim sSourceID As String = ""
        Dim sMillID As String = ""
        Dim rowsToDelete() As DataRow = Nothing

        Try
            With cInit.Database
                ' Keys come from the stored header row, so the rows removed are the ones saved
                ' under the feed's previous name and IDs.
                sFeedName = "" & oDtRow(msFeedName)
                sSourceID = "" & oDtRow(msSourceID)
                sMillID = "" & oDtRow(msMill_ID)
                ' The same text serves as a SQL WHERE clause and as a DataTable.Select filter, so
                ' the quoting from QuotedString has to be valid in both.
                sWhereCondition = " Name = " & moGlobalGen.QuotedString(sFeedName, False) & " AND SourceID= " & moGlobalGen.QuotedString(sSourceID, False) & " AND  Mill_ID = " & moGlobalGen.QuotedString(sMillID, False)
                sDeleteQuery = " DELETE FROM Feeds_Data_1 WHERE " & sWhereCondition
                ' Each DELETE runs only if the one before it left ErrorMsg empty, so the first
                ' failure stops the rest and the method returns False. It runs on the caller's
                ' connection, inside any transaction the caller has started.
                .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sDeleteQuery)
                If .ErrorMsg = "" Then
                    sDeleteQuery = " DELETE  FROM Feeds_Data_2 WHERE " & sWhereCondition
                    .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sDeleteQuery)
                    If .ErrorMsg = "" Then
                        sDeleteQuery = " DELETE  FROM Feeds_Data_3 WHERE " & sWhereCondition
                        .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sDeleteQuery)
                        If .ErrorMsg = "" Then
                            sDeleteQuery = " DELETE  FROM Default_Jalnenex WHERE " & sWhereCondition
                            .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sDeleteQuery)
                            If .ErrorMsg = "" Then
                                ' Only after all four DELETEs succeed are the matching in-memory
                                ' rows removed. AcceptChanges then drops them for good, so later
                                ' GetChanges calls do not send them as deletes.
                                bDeleteSuccess = True
                                rowsToDelete = moFeed_Data1.Select(sWhereCondition)
                                ' Only the first matching row in each table is deleted.
                                If rowsToDelete.Length > 0 Then
                                    rowsToDelete(0).Delete()
                                End If
                                rowsToDelete = moFeed_Data2.Select(sWhereCondition)
                                If rowsToDelete.Length > 0 Then
                                    rowsToDelete(0).Delete()
                                End If
                                rowsToDelete = moFeed_Data3.Select(sWhereCondition)
                                If rowsToDelete.Length > 0 Then
                                    rowsToDelete(0).Delete()
                                End If
                                rowsToDelete = moFeed_DefaultJalnenex.Select(sWhereCondition)
                                If rowsToDelete.Length > 0 Then
                                    rowsToDelete(0).Delete()
                                End If
                                moFeed_Data1.AcceptChanges()
                                moFeed_Data2.AcceptChanges()
                                moFeed_Data3.AcceptChanges()
                                moFeed_DefaultJalnenex.AcceptChanges()
                            End If
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            DeleteFeedChemicalCompDetails = bDeleteSuccess
        End Try
    End Function

    ''' <summary>
    ''' Deletes one feed through DeleteFeed while the connection is open, then closes it, and calls
    ''' DeleteCompositeAsFeed only when the feed deletion returned True. The result is the last
    ''' call's value, and it is False when the connection fails to open.
    ''' </summary>
    Public Function DeleteMasterFeeds(ByVal sFeedName As String, ByVal sSourceID As String, ByVal sMillID As String) As Boolean

        Dim bDeleteMasterFeeds As Boolean = False
        Dim iCount As Integer = 0
        Dim bOpenConnectionSuccess As Boolean = False
        Dim oDatabase As PriroZo.cDatabase

        Try
            oDatabase = cInit.Database
            If oDatabase.OpenConnection() = True Then
                bOpenConnectionSuccess = True
                bDeleteMasterFeeds = DeleteFeed(sFeedName, sSourceID, sMillID)
                ' The connection is closed before DeleteCompositeAsFeed runs, so that call does
                ' not use this method's connection.
                oDatabase.CloseConnection()

                If bDeleteMasterFeeds Then
                    bDeleteMasterFeeds = DeleteCompositeAsFeed()
                End If

                bOpenConnectionSuccess = False

            End If
        Catch ex As Exception
            ' An exception gives a False result and sets error message 47.
            bDeleteMasterFeeds = False
            msErrorMessage = GetLangString(47)

            moException.HandleException(ex)
        Finally
            DeleteMasterFeeds = bDeleteMasterFeeds

        End Try
    End Function

    ''' <summary>
    ''' Updates the composites that contain the listed feeds first, and deletes the feeds only when
    ''' that update returns True. A table that is Nothing or empty returns False without doing
    ''' anything.
    ''' </summary>
    Public Function DeleteMasterFeeds(ByVal oDataTableForFeedTobeDeleted As DataTable) As Boolean

        Dim bDeleteMasterFeeds As Boolean = False
        Dim iCount As Integer = 0
        Dim bOpenConnectionSuccess As Boolean = False
        Dim oCompositeToBeUpdated As DataTable = Nothing
        Dim oDatabase As PriroZo.cDatabase

        Try
            If Not oDataTableForFeedTobeDeleted Is Nothing Then
                If oDataTableForFeedTobeDeleted.Rows.Count > 0 Then
                    'When user wants to delete a feed which is already part of a composite
                    'get all those composites that contains this feed
                    oCompositeToBeUpdated = GetCompositeWithSelectedFeeds(oDataTableForFeedTobeDeleted)
                    'call function to update composite table
                    If UpdateComposites(oCompositeToBeUpdated, oDataTableForFeedTobeDeleted) = True Then
                        oDatabase = cInit.Database
                        If oDatabase.OpenConnection() = True Then
                            bOpenConnectionSuccess = True

                            ' Each row's name, source ID and mill ID columns are passed to
                            ' DeleteFeed. The value returned comes from DeleteCompositeAsFeed
                            ' below, not from these calls.
                            For Each rowForFeedTobeDeleted As DataRow In oDataTableForFeedTobeDeleted.Rows
                                bDeleteMasterFeeds = DeleteFeed(CStr("" & rowForFeedTobeDeleted(msFeedName)), _
                                        CStr("" & rowForFeedTobeDeleted(msSourceID)), CStr("" & rowForFeedTobeDeleted(msMill_ID)))
                            Next
                            oDatabase.CloseConnection()

                            bDeleteMasterFeeds = DeleteCompositeAsFeed()
                            ' UpdateComposites is called again with the same tables after the
                            ' deletions, and its result is not read.
                            UpdateComposites(oCompositeToBeUpdated, oDataTableForFeedTobeDeleted)
                            bOpenConnectionSuccess = False

                        End If
                        ' The local reference is cleared; cInit.Database itself is left as it is.
                        oDatabase = Nothing
                    End If
                End If
            End If

        Catch ex As Exception
            bDeleteMasterFeeds = False
            msErrorMessage = GetLangString(47)

            moException.HandleException(ex)
        Finally
            oCompositeToBeUpdated = Nothing
            DeleteMasterFeeds = bDeleteMasterFeeds

        End Try
    End Function
    ''' <summary>
    ''' Builds the shared moFeedsTobeDeleted table on the first call, with name, source ID and mill
    ''' ID columns, plus msSource when feeds do not come from the master feedbank. Later calls only
    ''' clear its rows, so the column set is fixed by whatever source was set on the first call.
    ''' </summary>
    Public Function GetCloneTableForFeedsDeleted() As DataTable

        Try
            If (moFeedsTobeDeleted Is Nothing) Then
                moFeedsTobeDeleted = New DataTable
                moFeedsTobeDeleted.Columns.Add(New DataColumn(msFeedName))
                moFeedsTobeDeleted.Columns.Add(New DataColumn(msSourceID))
                moFeedsTobeDeleted.Columns.Add(New DataColumn(msMill_ID))
                If Not muSourceToGetFeeds = SourceForFeed.FromMasterFeedbank Then
                    moFeedsTobeDeleted.Columns.Add(New DataColumn(msSource))
                End If
            Else
                moFeedsTobeDeleted.Clear()
            End If
            ' Leaves the table with no pending changes, so callers start from an unchanged, empty
            ' table.
            moFeedsTobeDeleted.AcceptChanges()

        Catch ex As Exception
            moFeedsTobeDeleted.Clear()
            moException.HandleException(ex)
        Finally
            ' The caller receives the shared field itself rather than a copy, so rows it adds stay
            ' in moFeedsTobeDeleted until the next call clears them.
            GetCloneTableForFeedsDeleted = moFeedsTobeDeleted

        End Try
    End Function


End Class
