' Loads feed records into the class's shared tables (moFeed_Header, moFeed_Data3,
' moFeed_DefaultJalnenex and moCompositeAsFeed), either from the master feedbank through
' cInit.Database or from a separate library Access file at msDataabsePath.
' GetFeedsFromMasterFeedbank picks a filter (mill IDs, a list of feeds, or none) and calls
' GetFeedsWithSelectionCriteria once or once per feed. That function runs the queries, may insert
' a missing Default_Jalnenex row and call itself again, then merges rows into the shared tables.
' Each shared table is cloned from the first result and only merged into afterwards, so rows from
' repeated calls accumulate. GetFeedDataFromFeedLibrary opens its own connection, merges header
' and Data3 rows, renames the table-qualified key columns, then hands off to
' AssignFeedLibraryDataToStructure.
Imports System.Data.OleDb
Imports PriroZo

Partial Public Class cFeed_Master
    Inherits cFeed
#Region "Constants of Column name & Table name for Feed Header, Data3 Amt and Default Amt "
#End Region
#Region "For getting multiple Feeds from Library Feedbank"
#End Region
    'Object variables for Feeds Library

    'Feeds Dataset

    'To maintain the list of feeds that has to be fetched from both MasterFeedbank or FeedsLibrary

    'Feed Default Amounts parameteres which needs to replace the value in Default_Jalnenex table during the re-Iteration.

#Region "Feed from Master feedbank code "
    ''' <summary>
    ''' Returns True only when feeds were found and AssignFeedFromFBMToStructure then succeeds. A
    ''' non-empty moMillIDsToGetFeed takes priority. Otherwise, a Nothing or empty moFeedsToGet
    ''' fetches every feed under " WHERE 1=1 ", and a filled one runs one query per listed feed.
    ''' </summary>
    Private Function GetFeedsFromMasterFeedbank() As Boolean
        Dim sWhereClause As String = ""
        'string variable to copy all the millIDs to get Feed 
        Dim sMillIDS As String = ""
        'variable for MillId loop
        Dim nIndex As Integer = 0
        Dim blnFound As Boolean = False
        Dim nFeedsIndex As Integer
        Dim bIsLastIteration As Boolean = False
        Dim oRows() As DataRow = Nothing
        Try
            Dim oDatabase As cDatabase = cInit.Database
            If oDatabase.OpenConnection = True Then
                'changes for resolving the issue when Mill_ID column is not of string datatype ..
                sWhereClause = " WHERE 1=1 "
                ' The " WHERE 1=1 " base lets the mill ID filter start with " AND " like every
                ' other fragment appended later.
                If moMillIDsToGetFeed.Rows.Count > 0 Then
                    ' GetInQueryString joins the msMill_ID values of moMillIDsToGetFeed into the
                    ' list placed inside IN( ).
                    sMillIDS = GetInQueryString(moMillIDsToGetFeed, msMill_ID)
                    sWhereClause = sWhereClause & " AND Feeds.Mill_ID IN(" & sMillIDS & ")"
                    blnFound = GetFeedsWithSelectionCriteria(sWhereClause, True)
                Else
                    If moFeedsToGet Is Nothing Then
                        blnFound = GetFeedsWithSelectionCriteria(sWhereClause, True)
                    Else
                        If moFeedsToGet.Rows.Count > 0 Then
                            For nFeedsIndex = 0 To moFeedsToGet.Rows.Count - 1
                                ' This replaces the " WHERE 1=1 " base entirely, so each pass
                                ' matches exactly one feed key of name, source ID and mill ID.
                                sWhereClause = " WHERE Feeds.Name = " & moGlobalGen.QuotedString(CStr(moFeedsToGet.Rows(nFeedsIndex)(msFeedName)), False) _
                                    & " AND Feeds.SourceID = " & moGlobalGen.QuotedString(CStr(moFeedsToGet.Rows(nFeedsIndex)(msSourceID)), False) _
                                    & " AND Feeds.Mill_ID = " & moGlobalGen.QuotedString(CStr(moFeedsToGet.Rows(nFeedsIndex)(msMill_ID)), False)
                                'Setting Global variables for Default_Jalnenex table during Iteration.
                                msFeedName_DefaultJalnenex = moGlobalGen.QuotedString(CStr(moFeedsToGet.Rows(nFeedsIndex)(msFeedName)), False)
                                ' Set before the call below because its Default_Jalnenex insert reads
                                ' these. They hold QuotedString output, which is pasted as-is into
                                ' the INSERT.
                                msFeedSourceID_DefaultJalnenex = moGlobalGen.QuotedString(CStr(moFeedsToGet.Rows(nFeedsIndex)(msSourceID)), False)
                                msFeedMill_ID_DefaultJalnenex = moGlobalGen.QuotedString(CStr(moFeedsToGet.Rows(nFeedsIndex)(msMill_ID)), False)
                                ' Only the final pass sends True as bRenameColumn, so the Access
                                ' column renaming happens once, after all feeds are merged into
                                ' moFeed_Header. With 3 feeds, passes 0 and 1 send False and pass
                                ' 2 sends True.
                                If nFeedsIndex = moFeedsToGet.Rows.Count - 1 Then
                                    bIsLastIteration = True
                                Else
                                    bIsLastIteration = False
                                End If
                                ' Pass 0 sets the result, and any later failure clears it without
                                ' a later success restoring it. With feeds A, B and C where only B
                                ' fails, blnFound becomes True after A, False after B and stays
                                ' False after C. If A fails, it stays False.
                                If GetFeedsWithSelectionCriteria(sWhereClause, bIsLastIteration) = False Then
                                    blnFound = False
                                ElseIf nFeedsIndex = 0 Then
                                    blnFound = True
                                End If
                            Next
                        Else
                            blnFound = GetFeedsWithSelectionCriteria(sWhereClause, True)
                        End If
                    End If
                End If
                ' The connection is closed before renaming and the composite lookup, and
                ' GetCompositeAsFeedDetails opens a connection of its own.
                oDatabase.CloseConnection()
                If blnFound = True Then
                    If mbGetChemicalComponentValue Then
                        Dim nLowerCurrentIndex As Integer = 16
                        If moFeed_Data3 IsNot Nothing Then
                            ' This relies on the reordering in GetFeedsWithSelectionCriteria. That
                            ' left the columns named msFeedName and msSourceID at positions 0 and
                            ' 1 and the prepended Feeds.Mill_ID column at position 2, so these
                            ' three ordinals give both tables the same key names.
                            moFeed_Data3.Columns(0).ColumnName = msFeedName
                            moFeed_Data3.Columns(1).ColumnName = msSourceID
                            moFeed_Data3.Columns(2).ColumnName = msMill_ID
                            '''''''''''For Default Amt------------------------------
                            moFeed_DefaultJalnenex.Columns(0).ColumnName = msFeedName
                            moFeed_DefaultJalnenex.Columns(1).ColumnName = msSourceID
                            moFeed_DefaultJalnenex.Columns(2).ColumnName = msMill_ID
                        End If
                    End If
                End If
            Else
                msErrorMessage = oDatabase.ErrorMsg
            End If
            oDatabase = Nothing
            ' Composite_Feeds is read only when mbSaveFeedAsComposite is set and moFeed_Header
            ' holds at least one row whose FeedType is "Composite".
            If blnFound = True Then
                'to find and fetch Composite Feed details if exists in the struture.
                oRows = moFeed_Header.Select("FeedType= " & moGlobalGen.QuotedString("Composite", False))
                If mbSaveFeedAsComposite Then
                    If oRows IsNot Nothing Then
                        If oRows.Length > 0 Then GetCompositeAsFeedDetails()
                    End If
                End If
            End If
            'The function used to assign values from the FBM records to the ouput Feed structure and child objects
            If blnFound Then blnFound = AssignFeedFromFBMToStructure()
        Catch ex As Exception
            ' Any exception makes the whole fetch report False and is passed to moException. The
            ' Finally block sets the return value on both paths.
            blnFound = False
            moException.HandleException(ex)
        Finally
            GetFeedsFromMasterFeedbank = blnFound
        End Try
    End Function
    ''' <summary>
    ''' Loads the composite feed records into the composite-as-feed table
    ''' and adds a FeedIndex column to it.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetCompositeAsFeedDetails()
        Dim sSQL As String = ""
        Dim blnConnectionOpened As Boolean = False
        Try
            ' The whole Composite_Feeds table is read, not only the composites present in
            ' moFeed_Header.
            sSQL = "SELECT * FROM Composite_Feeds"
            Dim oDatabase As cDatabase = cInit.Database
            If oDatabase.OpenConnection = True Then
                blnConnectionOpened = True
                moCompositeAsFeed = oDatabase.GetDataTableUsingDataReader(sSQL, "CompositeAsFeed")
                ' FeedIndex is added as an empty Int32 column only when the table lacks it.
                ' AcceptChanges then leaves every loaded row in the Unchanged state.
                If Not moCompositeAsFeed.Columns.Contains("FeedIndex") Then moCompositeAsFeed.Columns.Add("FeedIndex", Type.GetType("System.Int32"))
                moCompositeAsFeed.AcceptChanges()
                oDatabase.CloseConnection()
                blnConnectionOpened = False
            End If
            oDatabase = Nothing
        Catch ex As Exception
            ' On error the table is set to Nothing, so callers see no composite data instead of a
            ' partly built table.
            moCompositeAsFeed = Nothing
            moException.HandleException(ex)
        Finally
            ' blnConnectionOpened is still True only when an exception happened between opening
            ' and closing, so this closes the connection just on that path.
            If blnConnectionOpened Then cInit.Database.CloseConnection()
        End Try
    End Sub
    ' Call this to get multiple feeds based on where clause.
    Private Function GetFeedsWithSelectionCriteria(ByVal sWhere As String, Optional ByVal bRenameColumn As Boolean = True) As Boolean
        ' Returns True whenever no exception occurs, even when the queries return no rows. Results
        ' are merged into the shared tables, not returned, so successive calls with different
        ' sWhere values add up.
        Dim blnReturn As Boolean = False
        Dim sSQL As String = ""
        Dim sGetFields As String = ""
        'Need to add these columns to handle the chemical data 3 table.
        Dim sFirstPartOfSelect As String = ""
        Dim sThirdPartOfSelect As String = ""
        Dim nIndex As Integer = 0
        Dim nRowIndex As Integer = 0
        Dim oDataTable As DataTable = Nothing
        Dim oFeedChemicalTable As DataTable = Nothing
        Dim sFeedTypes As String = ""
        Dim sAppendString As String = ""
        Dim sDefaultAmtInsertQuery As String = ""
        Dim nCount As Integer = 0
        Dim nInsertDefAmtChildCount As Integer = 0
        Dim bInsertStatus As Boolean = False
        Dim oChildDataTable As DataTable = Nothing

        Try
            Dim oDatabase As cDatabase = cInit.Database
            ' A non-empty search text narrows the header query only. Single quotes are doubled so
            ' the text stays inside the LIKE literal. In Both mode the name is tried first: if no
            ' name in the current filter contains "corn", the filter switches to source IDs
            ' containing "corn".
            If msFeedSearchString.Trim <> "" Then
                sGetFields = " SELECT * FROM Feeds"
                If muSearchInColumn = mGlobal.SearchInColumn.InFeedName Then
                    sAppendString = " AND Feeds.Name like '%" & msFeedSearchString.Replace("'", "''") & "%' "
                ElseIf muSearchInColumn = mGlobal.SearchInColumn.InSourceID Then
                    sAppendString = " AND Feeds.SourceID like '%" & msFeedSearchString.Replace("'", "''") & "%' "
                Else 'muSearchInColumn = Both
                    sAppendString = " AND Feeds.Name like '%" & msFeedSearchString.Replace("'", "''") & "%' "
                    Dim sFetchCount As String = "SELECT COUNT(Name) FROM Feeds " & sWhere & sAppendString
                    ' This count runs before the feed-type filter is appended to sWhere below, so
                    ' the name-or-source-ID decision ignores feed types.
                    Dim nFetchCount As Integer = CInt(oDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteScalar, sFetchCount))
                    If nFetchCount = 0 Then
                        sAppendString = " AND Feeds.SourceID LIKE '%" & msFeedSearchString.Replace("'", "''") & "%' "
                    End If
                End If
            End If
            'If GetChemicalComponent property is True, then get Feed data from the feeds,Data1 and Data2 tables. 
            If (mbGetChemicalComponentValue = True) Then
                ' These are inner joins on the three-part key Name, SourceID and Mill_ID, so a
                ' feed missing a row in Feeds_Data_1 or Feeds_Data_2 yields no row. The zero-row
                ' branch below checks for that case against Feeds alone.
                sGetFields = "SELECT Feeds.*,Feeds_Data_1.*,Feeds_Data_2.* FROM ((Feeds INNER JOIN Feeds_Data_1 ON (Feeds.Mill_ID = Feeds_Data_1.Mill_ID) AND " _
                    & " (Feeds.SourceID = Feeds_Data_1.SourceID) AND (Feeds.Name = Feeds_Data_1.Name)) INNER JOIN Feeds_Data_2 ON (Feeds.Mill_ID = Feeds_Data_2.Mill_ID) AND " _
                    & " (Feeds.SourceID = Feeds_Data_2.SourceID) AND (Feeds.Name = Feeds_Data_2.Name))"

                ' Data_3 and Default_Jalnenex are read as separate tables, each with Feeds.Mill_ID
                ' prepended. These queries use sWhere but not the search text.
                sFirstPartOfSelect = " SELECT Feeds.Mill_ID, Feeds_Data_3.* FROM Feeds INNER JOIN Feeds_Data_3 ON (Feeds.Mill_ID = Feeds_Data_3.Mill_ID)  AND (Feeds.SourceID = Feeds_Data_3.SourceID) AND (Feeds.Name = Feeds_Data_3.Name)"
                '''For Getting Data From Default Amount Table
                sThirdPartOfSelect = " SELECT Feeds.Mill_ID, Default_Jalnenex.* FROM Feeds INNER JOIN Default_Jalnenex ON (Feeds.Mill_ID = Default_Jalnenex.Mill_ID)  AND (Feeds.SourceID = Default_Jalnenex.SourceID) AND (Feeds.Name = Default_Jalnenex.Name)"
            Else
                'Do not fetch chemical and nutrients when it is not needed
                sGetFields = "SELECT * FROM Feeds"
                ' Renaming targets join-qualified names such as Feeds.Name, which are expected
                ' only from the joined query above.
                bRenameColumn = False
            End If
            ' With feed types given, all queries share the extended sWhere and no Default_Jalnenex
            ' row is ever inserted. Without them, the insert check below can run.
            If moFeedTypesToGetFeed.Rows.Count > 0 Then
                sFeedTypes = GetInQueryString(moFeedTypesToGetFeed, msFeedType)
                ' Appended to sWhere so the feed-type filter also applies to the Data_3 and
                ' Default_Jalnenex queries.
                sWhere = sWhere & " AND FeedType IN (" & sFeedTypes & ")"
                ' sWhere must begin with " WHERE" because it is pasted straight after the FROM
                ' part. A typical result is " WHERE 1=1  AND Feeds.Mill_ID IN(...) AND FeedType IN
                ' (...)" followed by the search fragment and the ORDER BY.
                sSQL = sGetFields & sWhere & sAppendString & " ORDER BY Feeds.Name"
                oDataTable = oDatabase.GetDataTableUsingDataReader(sSQL, msTable_Feeds)
                If sFirstPartOfSelect.Trim <> "" Then
                    sSQL = sFirstPartOfSelect & sWhere & " ORDER BY Feeds.Name"
                    oFeedChemicalTable = oDatabase.GetDataTableUsingDataReader(sSQL, "Feed_Data_3")
                End If
                If sThirdPartOfSelect.Trim <> "" Then
                    sSQL = sThirdPartOfSelect & sWhere & " ORDER BY Feeds.Name"
                    oChildDataTable = oDatabase.GetDataTableUsingDataReader(sSQL, msTable_Feeds_DefAmounts)
                End If
            Else
                sSQL = sGetFields & sWhere & sAppendString & " ORDER BY Feeds.Name"
                oDataTable = oDatabase.GetDataTableUsingDataReader(sSQL, msTable_Feeds)
                If mbGetChemicalComponentValue Then
                    If oDataTable IsNot Nothing Then
                        ' A count of zero from the joined query can mean the feed exists but lacks
                        ' a chemical-data row. The count against Feeds alone below tells these
                        ' cases apart.
                        If oDataTable.Rows.Count = 0 Then
                            Dim sFeedCount As String = "SELECT count(Name) FROM Feeds " & sWhere
                            ' Only when the join gave nothing but exactly one Feeds row matches is
                            ' a bare Default_Jalnenex row created. The inserted values are read
                            ' from that one Feeds row.
                            nCount = CInt(oDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteScalar, sFeedCount))
                            If nCount = 1 Then
                                ' The alias Feeds on Default_Jalnenex lets the same "Feeds."-qualified
                                ' WHERE clause apply to Default_Jalnenex columns.
                                Dim sFeedDefCount As String = "SELECT count(Name) FROM Default_Jalnenex Feeds" & sWhere
                                nInsertDefAmtChildCount = CInt(oDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteScalar, sFeedDefCount))
                                If nInsertDefAmtChildCount = 0 Then
                                    Dim oFeedRow As DataRow = oDatabase.GetDataTableUsingDataReader("SELECT Name, SourceID, Mill_ID FROM Feeds " & sWhere, msTable_Feeds).Rows(0)
                                    ' These overwrite the values GetFeedsFromMasterFeedbank set
                                    ' for this pass with the key of the single matching Feeds row,
                                    ' already wrapped by QuotedString.
                                    msFeedName_DefaultJalnenex = moGlobalGen.QuotedString(CStr(oFeedRow("Name")), False)
                                    msFeedSourceID_DefaultJalnenex = moGlobalGen.QuotedString(CStr(oFeedRow("SourceID")), False)
                                    msFeedMill_ID_DefaultJalnenex = moGlobalGen.QuotedString(CStr(oFeedRow("Mill_ID")), False)
                                    ' Only the three key columns are supplied. bInsertStatus is
                                    ' the CBool of what ExecuteQuery returns for the insert, and
                                    ' when True the whole method runs again below.
                                    sDefaultAmtInsertQuery = "Insert into Default_Jalnenex(Name,SourceID,Mill_ID) values(" & msFeedName_DefaultJalnenex & "," & msFeedSourceID_DefaultJalnenex & "," & msFeedMill_ID_DefaultJalnenex & ")"
                                    bInsertStatus = CBool(oDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sDefaultAmtInsertQuery))
                                End If
                            End If
                        End If
                    End If
                    ' Data_3 and Default_Jalnenex are queried whether or not the header query
                    ' returned rows.
                    sSQL = sFirstPartOfSelect & sWhere & " ORDER BY Feeds.Name"
                    oFeedChemicalTable = oDatabase.GetDataTableUsingDataReader(sSQL, "Feed_Data_3")
                    '''''Getting Data from Default Amount Table
                    sSQL = sThirdPartOfSelect & sWhere & " ORDER BY Feeds.Name"
                    oChildDataTable = oDatabase.GetDataTableUsingDataReader(sSQL, msTable_Feeds_DefAmounts)
                End If
            End If

            If bInsertStatus Then
                ' The second pass sees the inserted Default_Jalnenex row, so its count is no longer 0
                ' and it does not insert again. That ends the recursion. sWhere is unchanged here
                ' because the insert only happens when no feed types are given.
                GetFeedsWithSelectionCriteria(sWhere, bRenameColumn)
            Else
                ' Only the pass that did not insert merges rows. After an insert, the inner call
                ' does the merging and the outer call adds nothing. The shared header table is
                ' created from the first result's schema and only merged into afterwards.
                If moFeed_Header Is Nothing Then moFeed_Header = oDataTable.Clone
                If (mbGetChemicalComponentValue = True) Then
                    If Not oFeedChemicalTable Is Nothing Then
                        ' Moving the name column to 0 and then the source ID column to 1 shifts
                        ' the Feeds.Mill_ID column, which the SELECT put first, to position 2.
                        ' This holds whatever order the Data_3 columns themselves have.
                        oFeedChemicalTable.Columns(msFeedName).SetOrdinal(0)
                        oFeedChemicalTable.Columns(msSourceID).SetOrdinal(1)
                    End If
                    ' The reordering above must come before this Clone, because the clone fixes
                    ' the column order of moFeed_Data3 on the first call.
                    If moFeed_Data3 Is Nothing Then moFeed_Data3 = oFeedChemicalTable.Clone
                    If Not oFeedChemicalTable Is Nothing Then moFeed_Data3.Merge(oFeedChemicalTable)
                    If Not oChildDataTable Is Nothing Then
                        oChildDataTable.Columns(msFeedName).SetOrdinal(0)
                        oChildDataTable.Columns(msSourceID).SetOrdinal(1)
                    End If
                    If moFeed_DefaultJalnenex Is Nothing Then moFeed_DefaultJalnenex = oChildDataTable.Clone
                    If Not oChildDataTable Is Nothing Then moFeed_DefaultJalnenex.Merge(oChildDataTable)
                End If
                'finally we are merging both the table data into one table.
                moFeed_Header.Merge(oDataTable)
                ' Renaming applies only to Access and is skipped once msFeedName already exists. A
                ' later merge therefore does not try to rename the columns again.
                If bRenameColumn Then
                    If cInit.Database.DatabaseType = mCommonGlobals.DataSourceType.Access Then
                        If moFeed_Header.Columns.Contains(msFeedName) = False Then
                            moFeed_Header.Columns("Feeds.Name").ColumnName = msFeedName
                            moFeed_Header.Columns("Feeds.SourceID").ColumnName = msSourceID
                            moFeed_Header.Columns("Feeds.Mill_ID").ColumnName = msMill_ID
                        End If
                        'Moved here to fix the issue that came up when
                        'adding the composite feed fix.
                        bRenameColumn = False
                    End If
                End If
            End If
            oDatabase = Nothing
            blnReturn = True
        Catch ex As Exception
            blnReturn = False
            moException.HandleException(ex)
        Finally
            GetFeedsWithSelectionCriteria = blnReturn
        End Try
    End Function
#End Region

#Region "Feed from Library Feedbank code"
    Private Function GetFeedDataFromFeedLibrary() As Boolean
        ' Reads from the library Access file at msDataabsePath with its own cDatabase and the
        ' library password, not through cInit.Database. Library tables use FeedName and a key that
        ' includes Source. Returns True only when rows were found and
        ' AssignFeedLibraryDataToStructure succeeds.
        Dim blnConnectionOpened As Boolean = False
        Dim oDatabase As cDatabase = Nothing
        Dim blnGetFeedFromLibrary As Boolean = False
        Dim sSQLHead As String = ""
        'Adding 4th param for getting data from FeedsChemical_II Table
        Dim sSqlchemicalData3 As String = ""
        Dim oFeedTable As DataTable = Nothing
        Dim oFeedCHMCTable As DataTable = Nothing
        Dim oFeedCHMCData3Table As DataTable = Nothing
        Dim oFeedDefaultJalnenexTable As DataTable = Nothing

        Dim sFeedTypes As String = ""
        Dim sWhere As String = ""
        Dim sMultipleFeedsWhere As String = ""
        Dim sFetchCntQuery As String = ""
        Dim nCnt As Integer = 0
        Dim sSQLFeed As String = ""
        Dim oDBTable As DataTable = Nothing
        Dim s2XDatabaseVersion As String = String.Empty
        Dim oTable As DataTable = Nothing
        Try
            ' A missing library file sets message text 88 and returns False without opening
            ' anything.
            If System.IO.File.Exists(msDataabsePath) Then
                oDatabase = New cDatabase
                With oDatabase
                    .DatabaseType = mCommonGlobals.DataSourceType.Access
                    .MDBPath = msDataabsePath
                    .OpenConnectionToReadData = True
                    .DatabasePassword = mGlobal.gsLibraryFeedbankPassword
                End With

                If oDatabase.OpenConnection = True Then
                    blnConnectionOpened = True
                    ' Left joins keep feeds that have no chemical or default-amount rows. The
                    ' trailing WHERE 1=1 lets every filter fragment be appended with " AND ".
                    sSQLHead = "SELECT Feeds.*, Feeds_Chemical.*, Feeds_DefaultJalnenex.*" & _
                        "FROM (Feeds LEFT JOIN Feeds_Chemical ON (Feeds.FeedName = Feeds_Chemical.FeedName) AND " & _
                            "(Feeds.SourceID = Feeds_Chemical.SourceID) AND (Feeds.Source = Feeds_Chemical.Source) " & _
                            "AND (Feeds.Mill_ID = Feeds_Chemical.Mill_ID)) " & _
                            "LEFT JOIN Feeds_DefaultJalnenex ON (Feeds.FeedName = Feeds_DefaultJalnenex.FeedName) AND " & _
                            "(Feeds.SourceID = Feeds_DefaultJalnenex.SourceID) AND (Feeds.Source = Feeds_DefaultJalnenex.Source) " & _
                            "AND (Feeds.Mill_ID = Feeds_DefaultJalnenex.Mill_ID) WHERE 1=1"
                    'New table added 
                    sSqlchemicalData3 = " SELECT Feeds.*, Feeds_Chemical_II.* FROM Feeds LEFT JOIN Feeds_Chemical_II ON (Feeds.Mill_ID = Feeds_Chemical_II.Mill_ID) " & _
                                        " AND (Feeds.SourceID = Feeds_Chemical_II.SourceID)" & _
                                        " AND (Feeds.FeedName = Feeds_Chemical_II.FeedName)" & _
                                        " WHERE 1=1"
                    ' sMultipleFeedsWhere is still empty when this count runs, because the
                    ' feed-type filter is added afterwards. The choice between FeedName and
                    ' SourceID matching therefore ignores feed types.
                    If msFeedSearchString.Trim <> "" Then
                        sWhere = " AND Feeds.FeedName like '%" & msFeedSearchString.Replace("'", "''") & "%' "
                        sFetchCntQuery = "SELECT COUNT(FeedName) FROM Feeds WHERE 1=1 " & sMultipleFeedsWhere & sWhere
                        nCnt = CInt(oDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteScalar, sFetchCntQuery))
                        If nCnt = 0 Then
                            sWhere = " AND Feeds.SourceID LIKE '%" & msFeedSearchString.Replace("'", "''") & "%' "
                        End If
                    Else
                        sWhere = ""
                    End If

                    ' The feed-type IN list is appended to both the header and the
                    ' Feeds_Chemical_II queries.
                    If moFeedTypesToGetFeed.Rows.Count > 0 Then
                        sFeedTypes = GetInQueryString(moFeedTypesToGetFeed, msFeedType)
                        sMultipleFeedsWhere = sMultipleFeedsWhere & " AND FeedType IN (" & sFeedTypes & ")"
                    Else
                    End If
                    ' Each listed feed is matched by FeedName, SourceID and Source, not by mill
                    ' ID. Found rows are merged into the shared tables pass by pass.
                    If moFeedsToGet IsNot Nothing AndAlso moFeedsToGet.Rows.Count > 0 Then
                        Dim iFeedsIndex As Integer
                        For iFeedsIndex = 0 To moFeedsToGet.Rows.Count - 1

                            sSQLFeed = sSQLHead & sMultipleFeedsWhere & sWhere _
                                & " AND Feeds.FeedName = " & moGlobalGen.QuotedString(CStr(moFeedsToGet.Rows(iFeedsIndex)(msFeedName)), False) _
                                & " AND Feeds.SourceID = " & moGlobalGen.QuotedString(CStr(moFeedsToGet.Rows(iFeedsIndex)(msSourceID)), False) _
                                & " AND Feeds.Source = " & moGlobalGen.QuotedString(CStr(moFeedsToGet.Rows(iFeedsIndex)(msSource)), False)

                            oFeedTable = oDatabase.GetDataTableUsingDataReader(sSQLFeed, "Feed")
                            'New Table started.....
                            sSQLFeed = sSqlchemicalData3 & sMultipleFeedsWhere & sWhere _
                                & " AND Feeds.FeedName = " & moGlobalGen.QuotedString(CStr(moFeedsToGet.Rows(iFeedsIndex)(msFeedName)), False) _
                                & " AND Feeds.SourceID = " & moGlobalGen.QuotedString(CStr(moFeedsToGet.Rows(iFeedsIndex)(msSourceID)), False) _
                                & " AND Feeds.Source = " & moGlobalGen.QuotedString(CStr(moFeedsToGet.Rows(iFeedsIndex)(msSource)), False)
                            ' As old database doesn't contain feeds_chemical_II table , so added table check condition
                            'in case of multiple feed request
                            Try
                                oFeedCHMCData3Table = oDatabase.GetDataTableUsingDataReader(sSQLFeed, "Feed_ChemicalComp_II")
                            Catch ex As Exception
                                moException.HandleException(ex)
                            End Try

                            ' Any pass that returns header or Data3 rows makes the result True. A
                            ' Nothing header table sets message text 87 but the loop goes on, and
                            ' an empty one sets no message here.
                            If Not oFeedTable Is Nothing Then
                                If oFeedTable.Rows.Count > 0 Then
                                    If (moFeed_Header Is Nothing) Then moFeed_Header = oFeedTable.Clone
                                    moFeed_Header.Merge(oFeedTable)
                                    blnGetFeedFromLibrary = True
                                End If
                            Else
                                msErrorMessage = GetLangString(87)
                            End If
                            If Not oFeedCHMCData3Table Is Nothing Then
                                If oFeedCHMCData3Table.Rows.Count > 0 Then
                                    If moFeed_Data3 Is Nothing Then moFeed_Data3 = oFeedCHMCData3Table.Clone
                                    moFeed_Data3.Merge(oFeedCHMCData3Table)
                                    blnGetFeedFromLibrary = True
                                End If
                            End If
                        Next
                    Else
                        sSQLHead = sSQLHead & sMultipleFeedsWhere & sWhere
                        oFeedTable = oDatabase.GetDataTableUsingDataReader(sSQLHead, "Feed")
                        'New data table
                        sSqlchemicalData3 = sSqlchemicalData3 & sMultipleFeedsWhere & sWhere
                        ' Unlike the per-feed loop, this query has no inner Try. An error here
                        ' goes to the outer Catch, and the method returns False.
                        oFeedCHMCData3Table = oDatabase.GetDataTableUsingDataReader(sSqlchemicalData3, "Feed_chemicalComp_II")
                        If Not oFeedTable Is Nothing Then
                            If oFeedTable.Rows.Count > 0 Then
                                If (moFeed_Header Is Nothing) Then moFeed_Header = oFeedTable.Clone
                                moFeed_Header.Merge(oFeedTable)
                                blnGetFeedFromLibrary = True
                            Else
                                msErrorMessage = GetLangString(233)
                            End If
                        Else
                            msErrorMessage = GetLangString(87)
                        End If
                        If Not oFeedCHMCData3Table Is Nothing Then
                            If oFeedCHMCData3Table.Rows.Count > 0 Then
                                If moFeed_Data3 Is Nothing Then moFeed_Data3 = oFeedCHMCData3Table.Clone
                                moFeed_Data3.Merge(oFeedCHMCData3Table)
                                blnGetFeedFromLibrary = True
                            End If
                        End If
                    End If
                    ' Mill_ID presence is judged from the last header result. The joined select
                    ' names it Feeds.Mill_ID when the library Feeds table has that column.
                    If oFeedTable.Columns.Contains("Feeds.Mill_ID") Then
                        mbMillIDFieldIsPresentInLibrary = True
                    Else
                        mbMillIDFieldIsPresentInLibrary = False
                    End If
                    If Not moFeed_Header Is Nothing Then

                        ' A header without msFeedLab builds a message that includes the DBVersion
                        ' value from DBINFO, but the load continues.
                        If moFeed_Header.Columns.Contains(msFeedLab) = False Then

                            oDBTable = oDatabase.GetDataTableUsingDataReader("SELECT * FROM DBINFO WHERE DBKey='DBVersion'", "DBINFO")
                            If Not oDBTable Is Nothing Then
                                If oDBTable.Rows.Count > 0 Then
                                    s2XDatabaseVersion = CStr(oDBTable.Rows(0)("DBValue"))
                                End If
                            End If
                            msErrorMessage = GetLangString(277) & " " & _
                                msDataabsePath & " " & GetLangString(278) & _
                                            s2XDatabaseVersion & GetLangString(279)
                        End If
                        ' The first row's Feedbank_Version is converted to Single and stored in
                        ' mnFBVersion. An empty Feedbank_Properties table leaves mnFBVersion
                        ' unchanged.
                        oTable = oDatabase.GetDataTableUsingDataReader("SELECT * FROM Feedbank_Properties", "Feedbank_Properties")

                        If Not oTable Is Nothing Then
                            If oTable.Rows.Count > 0 Then
                                mnFBVersion = CType(oTable.Rows(0)("Feedbank_Version"), Single)
                            End If
                        End If
                    End If

                    ' Resetting the flag stops the Finally block from closing the connection a
                    ' second time.
                    oDatabase.CloseConnection()
                    blnConnectionOpened = False
                Else
                    msErrorMessage = oDatabase.ErrorMsg

                End If
                ' Each rename runs only when the plain key name is absent, turning the
                ' join-qualified Feeds.FeedName, Feeds.SourceID and Feeds.Source, and
                ' Feeds.Mill_ID when present, into the key names.
                If blnGetFeedFromLibrary Then
                    If moFeed_Header.Columns.Contains(msFeedName) = False Then
                        moFeed_Header.Columns("Feeds.FeedName").ColumnName = msFeedName
                    End If
                    If moFeed_Header.Columns.Contains(msSourceID) = False Then
                        moFeed_Header.Columns("Feeds.SourceID").ColumnName = msSourceID
                    End If
                    If moFeed_Header.Columns.Contains(msSource) = False Then
                        moFeed_Header.Columns("Feeds.Source").ColumnName = msSource
                    End If
                    If moFeed_Data3 IsNot Nothing AndAlso moFeed_Data3.Columns.Contains(msFeedName) = False Then
                        moFeed_Data3.Columns("Feeds.FeedName").ColumnName = msFeedName
                    End If
                    If moFeed_Data3 IsNot Nothing AndAlso moFeed_Data3.Columns.Contains(msSourceID) = False Then
                        moFeed_Data3.Columns("Feeds.SourceID").ColumnName = msSourceID
                    End If
                    If moFeed_Data3 IsNot Nothing AndAlso moFeed_Data3.Columns.Contains(msSource) = False Then
                        moFeed_Data3.Columns("Feeds.Source").ColumnName = msSource
                    End If
                    'Mill_ID is also a part of the feeds table from 1.0sp3 branch
                    If mbMillIDFieldIsPresentInLibrary Then
                        If moFeed_Header.Columns.Contains(msMill_ID) = False Then
                            moFeed_Header.Columns("Feeds.Mill_ID").ColumnName = msMill_ID
                        End If
                        If moFeed_Data3 IsNot Nothing AndAlso moFeed_Data3.Columns.Contains(msMill_ID) = False Then
                            moFeed_Data3.Columns("Feeds.Mill_ID").ColumnName = msMill_ID
                        End If
                    End If
                    ' Success now depends on the structure assignment. A failure sets the combined
                    ' message texts 234 and 235.
                    blnGetFeedFromLibrary = AssignFeedLibraryDataToStructure()
                    If blnGetFeedFromLibrary Then
                    Else
                        msErrorMessage = GetLangString(234) & " " & GetLangString(235)
                    End If
                End If
            Else
                msErrorMessage = GetLangString(88)
            End If
        Catch ex As Exception
            blnGetFeedFromLibrary = False
            moException.HandleException(ex)
        Finally
            ' On the error path the connection may still be open, so it is closed here before the
            ' result is returned.
            If blnConnectionOpened Then oDatabase.CloseConnection()
            oDatabase = Nothing
            oFeedCHMCTable = Nothing
            oFeedDefaultJalnenexTable = Nothing
            oFeedTable = Nothing
            GetFeedDataFromFeedLibrary = blnGetFeedFromLibrary
        End Try
    End Function

#End Region

End Class
