' Loads composite recipe rows into the shared moCompositeData table and then passes them to a
' structure-building routine; the rows come either from the Composite_Feeds_Data table behind
' cInit.Database or from a separate Access feed library. The shared fields tie the steps together:
' moFeedDataToGetComposite, when set, is turned into the list of composite keys that use those
' feeds, that list is kept in moCompositeDataToGet, and each key is then queried to fill
' moCompositeData. GetComposites_New hands the key list to a recursive helper that also loads
' composites nested inside composites and tags their rows with a CompLevel number. Each public
' loader returns True only when loading and structure building both succeed, and it routes
' exceptions to moException.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports PriroZo
Imports JalnoVan

Partial Public Class cComposite_Master
    Inherits cComposite

    'Added new variable for handling notification message for wrong Composites added in the log file.
    '---started---
    '---ended---
    'Added new variable for pulling the version value.
    '---Started---
    '----Ended---

    Public Function GetComposites(Optional ByVal bSkipUnitConversion As Boolean = False) As Boolean
        'This private procedure will fetch the composite data from the database and store it in "CompositeDataStructure".
        Dim bOKSoFar As Boolean = False
        Dim sCommand As String = ""
        Dim iRow As Integer = 0
        Dim iColumn As Integer = 0
        Dim bDBConnIsOpen As Boolean = False
        Dim sFeedWhereClause As String = ""
        Dim oCompositeDt As DataTable = Nothing
        Try
            ' The "WHERE 1=1" base lets every key filter below be appended as a run of " AND ..."
            ' clauses without checking whether it is the first condition.
            sCommand = "SELECT * FROM Composite_Feeds_Data WHERE 1=1"

            With cInit.Database
                ' When the connection cannot be opened, nothing is loaded, bOKSoFar stays False
                ' and the function returns False.
                bDBConnIsOpen = .OpenConnection()
                If bDBConnIsOpen Then
                    'This will pull all the Composites and Composites within Composites of selected Composites based on its FeedName, FeedSourceID and FeedMill_ID 
                    '----Started----
                    If moCompositeDataToGet Is Nothing Then
                        If moFeedDataToGetComposite Is Nothing Then
                            ' With neither a key list nor a feed list set, the whole composite
                            ' table is loaded and moCompositeDataToGet stays Nothing, so the
                            ' per-key reload below is skipped.
                            moCompositeData = .GetDataTableUsingDataReader(sCommand, msTable_composite)
                        Else
                            If moCompositeData Is Nothing Then
                                ' Retrieve the table structure to hold the data.
                                moCompositeData = cInit.GetBlankDataTable(msTable_composite, cInit.Database, "")
                            Else
                                ' Clearing rows instead of rebuilding the table keeps its columns,
                                ' including a CompositeIndex column added by an earlier call.
                                moCompositeData.Rows.Clear()
                            End If
                            Dim sCommandN As String = sCommand

                            For Each oRow As DataRow In moFeedDataToGetComposite.Rows
                                ' Reports progress through ShowMessage, using the first column of
                                ' the feed row being searched.
                                RaiseEvent ShowMessage(GetLangString(216) & "" & oRow.Item(0))
                                ' Matches on the feed-side columns, so each query returns the rows
                                ' of every composite that lists this feed; a feed row with name A,
                                ' mill M1 and source S1 brings back all composite rows whose feed
                                ' name is A, feed mill is M1 and feed source is S1.
                                sFeedWhereClause = " AND " & msField_FeedName & " = " & moGlobalGen.QuotedString("" & oRow.Item(msField_CompName), False) & _
                                                    " AND " & msField_FeedMillID & " = " & moGlobalGen.QuotedString("" & oRow.Item(msField_MillID), False) & _
                                                    " AND " & msField_FeedSourceID & " = " & moGlobalGen.QuotedString("" & oRow.Item(msField_SourceID), False)
                                oCompositeDt = .GetDataTableUsingDataReader(sCommandN + sFeedWhereClause, msTable_composite)
                                ' The same composite can come back through several feeds, so
                                ' moCompositeData can hold repeats at this point; the distinct
                                ' projection below collapses them.
                                moCompositeData.Merge(oCompositeDt)
                            Next
                            Dim oCompSortDv As DataView = Nothing
                            Dim sUniqueColumnName() As String
                            ReDim sUniqueColumnName(2)
                            sUniqueColumnName(0) = msField_CompName
                            sUniqueColumnName(1) = msField_SourceID
                            ' These three columns form the key that identifies one composite in
                            ' the reload step.
                            sUniqueColumnName(2) = msField_MillID

                            oCompSortDv = moCompositeData.DefaultView
                            ' The sort string uses the literal column names Name, SourceID and
                            ' Mill_ID, so the table must carry columns with exactly those names.
                            oCompSortDv.Sort = "Name,SourceID,Mill_ID ASC"
                            ' ToTable with True keeps only distinct key combinations in sorted
                            ' order; rows (A,S1,M1), (A,S1,M1) and (B,S1,M1) give two keys.
                            ' Because the result is stored in the field, later calls find
                            ' moCompositeDataToGet set and skip this discovery stage.
                            moCompositeDataToGet = oCompSortDv.ToTable(True, sUniqueColumnName)
                        End If

                    End If
                    If Not moCompositeDataToGet Is Nothing Then
                        If moCompositeDataToGet.Rows.Count > 0 Then
                            If moCompositeData Is Nothing Then
                                ' Retrieve the table structure to hold the data.
                                moCompositeData = cInit.GetBlankDataTable(msTable_composite, cInit.Database, "")
                            Else
                                ' The rows gathered during discovery are only the matching lines
                                ' of each recipe, so they are dropped and each composite is
                                ' reloaded whole by its own key.
                                moCompositeData.Rows.Clear()
                            End If
                            Dim sCommandN As String = sCommand
                            For Each oCompRow As DataRow In moCompositeDataToGet.Rows
                                ' Unlike the discovery step, this filter uses the composite's own
                                ' name, mill and source columns, so it returns every line of that
                                ' composite's recipe.
                                sFeedWhereClause = " AND " & msField_CompName & " = " & moGlobalGen.QuotedString("" & oCompRow.Item(msField_CompName), False) & _
                                                                        " AND " & msField_MillID & " = " & moGlobalGen.QuotedString("" & oCompRow.Item(msField_MillID), False) & _
                                                                        " AND " & msField_SourceID & " = " & moGlobalGen.QuotedString("" & oCompRow.Item(msField_SourceID), False)
                                oCompositeDt = .GetDataTableUsingDataReader(sCommandN + sFeedWhereClause, msTable_composite)
                                moCompositeData.Merge(oCompositeDt)
                            Next
                            ' Marks the merged rows as unchanged, so later change tracking treats
                            ' them as loaded data.
                            moCompositeData.AcceptChanges()
                        End If
                    End If
                    '----Ended----
                    'Check for error.
                    If .ErrorMsg = "" Then
                        bOKSoFar = True
                        If Not moCompositeData Is Nothing Then
                            ' The index column is added once and kept; its values are not set
                            ' here.
                            If Not moCompositeData.Columns.Contains(msField_CompositeIndex) Then
                                moCompositeData.Columns.Add(msField_CompositeIndex, Type.GetType("System.Int32"))
                                moCompositeData.AcceptChanges()
                            End If
                        End If

                    Else
                        bOKSoFar = False
                    End If

                    'Close the connection.
                    .CloseConnection()
                    ' Resetting the flag stops the Finally block from closing the connection a
                    ' second time.
                    bDBConnIsOpen = False
                End If
            End With

            If bOKSoFar = True Then
                'Now assign this data to a structure.
                bOKSoFar = AssignDataToStructure(bSkipUnitConversion)
            End If

        Catch ex As Exception
            bOKSoFar = False
            ' A generic localized message is stored for the caller, while the exception itself
            ' goes to the shared handler.
            msErrorMessage = GetLangString(75)
            moException.HandleException(ex)
        Finally
            ' Closes the connection only when an exception skipped the normal close above.
            If bDBConnIsOpen Then cInit.Database.CloseConnection()
            GetComposites = bOKSoFar
        End Try
    End Function


    ''' <summary>
    ''' Works like GetComposites in the discovery stage, but loads through the recursive helper so
    ''' that nested composites are included and each row gets a CompLevel; the result is re-sorted
    ''' by that level before structure building, which always runs with unit conversion.
    ''' </summary>
    Public Function GetComposites_New() As Boolean
        'This private procedure will fetch the composite data from the database and store it in "CompositeDataStructure".
        Dim bOKSoFar As Boolean = False
        Dim sCommand As String = ""
        Dim iRow As Integer = 0
        Dim iColumn As Integer = 0
        Dim bDBConnIsOpen As Boolean = False
        Dim sFeedWhereClause As String = ""
        Dim oCompositeDt As DataTable = Nothing
        Try
            sCommand = "SELECT * FROM Composite_Feeds_Data WHERE 1=1"

            With cInit.Database
                bDBConnIsOpen = .OpenConnection()
                If bDBConnIsOpen Then
                    'This will pull all the Composites and Composites within Composites of selected Composites based on its FeedName, FeedSourceID and FeedMill_ID 
                    '----Started----
                    If moCompositeDataToGet Is Nothing Then
                        If moFeedDataToGetComposite Is Nothing Then
                            moCompositeData = .GetDataTableUsingDataReader(sCommand, msTable_composite)
                        Else
                            If moCompositeData Is Nothing Then
                                ' Retrieve the table structure to hold the data.
                                moCompositeData = cInit.GetBlankDataTable(msTable_composite, cInit.Database, "")
                            Else
                                moCompositeData.Rows.Clear()
                            End If
                            Dim sCommandN As String = sCommand

                            For Each oRow As DataRow In moFeedDataToGetComposite.Rows
                                RaiseEvent ShowMessage(GetLangString(216) & "" & oRow.Item(0))
                                sFeedWhereClause = " AND " & msField_FeedName & " = " & moGlobalGen.QuotedString("" & oRow.Item(msField_CompName), False) & _
                                                                        " AND " & msField_FeedMillID & " = " & moGlobalGen.QuotedString("" & oRow.Item(msField_MillID), False) & _
                                                                        " AND " & msField_FeedSourceID & " = " & moGlobalGen.QuotedString("" & oRow.Item(msField_SourceID), False)
                                oCompositeDt = .GetDataTableUsingDataReader(sCommandN + sFeedWhereClause, msTable_composite)
                                moCompositeData.Merge(oCompositeDt)
                            Next
                            Dim oCompSortDv As DataView = Nothing

                            oCompSortDv = moCompositeData.DefaultView
                            oCompSortDv.Sort = "Name,SourceID,Mill_ID ASC"
                            ' ToTable without arguments keeps every column and every row, repeats
                            ' included, unlike the distinct key list built in GetComposites; each
                            ' repeat is passed to the helper as a separate request.
                            moCompositeDataToGet = oCompSortDv.ToTable()

                        End If
                    End If

                    If Not moCompositeDataToGet Is Nothing Then
                        If moCompositeDataToGet.Rows.Count > 0 Then
                            'This will allow to get only those Composites, which will meets given specifications 
                            '----Started----
                            If Not moCompositeDataToGet.Columns.Contains("IsFetched") Then
                                ' IsFetched is a string column that the helper sets to "Y" for
                                ' requested keys it has loaded.
                                moCompositeDataToGet.Columns.Add("IsFetched")
                            End If
                            ' Rows are added to whatever moCompositeData already holds; unlike
                            ' GetComposites, the table is not cleared before the helper runs.
                            If GetCompositeWithSelectedCritera(moCompositeDataToGet) Then
                                Dim oCompSortDv As DataView = Nothing

                                If Not moCompositeData Is Nothing Then
                                    oCompSortDv = moCompositeData.DefaultView
                                    ' Sorting needs the CompLevel column, which
                                    ' GetCompositeWithSelectedCritera adds to
                                    ' moCompositeData.
                                    oCompSortDv.Sort = "CompLevel ASC"
                                    ' Sorting through DefaultView and ToTable replaces
                                    ' moCompositeData with a new table, so any reference to the
                                    ' old table no longer sees the sorted rows.
                                    moCompositeData = oCompSortDv.ToTable()
                                End If
                            End If
                            '----Ended------
                        End If
                    End If
                    '----Ended----

                    'Check for error.
                    If .ErrorMsg = "" Then
                        bOKSoFar = True
                        ' As in GetComposites, the column is added only when moCompositeData
                        ' holds a table at this point.
                        If Not moCompositeData Is Nothing AndAlso Not moCompositeData.Columns.Contains(msField_CompositeIndex) Then
                            ' Unlike GetComposites, no AcceptChanges follows the new column here.
                            moCompositeData.Columns.Add(msField_CompositeIndex, Type.GetType("System.Int32"))
                        End If

                    Else
                        bOKSoFar = False
                    End If

                    'Close the connection.
                    .CloseConnection()
                    bDBConnIsOpen = False
                End If
            End With

            If bOKSoFar = True Then
                'Now assign this data to a structure.
                bOKSoFar = AssignDataToStructure(False)
            End If

        Catch ex As Exception
            bOKSoFar = False
            msErrorMessage = GetLangString(75)
            moException.HandleException(ex)
        Finally
            If bDBConnIsOpen Then cInit.Database.CloseConnection()
            GetComposites_New = bOKSoFar
        End Try
    End Function

    ''' <summary>
    ''' Loads the composite rows for each key row in oCompositeToGet into moCompositeData. When
    ''' mbIncludeCompositewithinComposites is set, it also calls itself for each ingredient flagged
    ''' as a composite, raising miCurrentCompLevel before each nested call. It returns False only if
    ''' an exception is caught at this level; the result of a nested call is not checked.
    ''' </summary>
    Private Function GetCompositeWithSelectedCritera(ByVal oCompositeToGet As DataTable) As Boolean
        Dim bOKSoFar As Boolean = False
        Dim sCommand As String = ""
        Dim sFeedWhereClause As String = ""
        Dim oCompositeDt As DataTable = Nothing
        Dim sFilter As String = ""
        Dim oDrArray() As DataRow = Nothing
        Dim oCompositeAsFeed As DataTable = Nothing
        Dim oNewRow As DataRow = Nothing
        Dim bNeedToAddRowCall As Boolean = False
        Try
            With cInit.Database
                sCommand = "SELECT * FROM Composite_Feeds_Data WHERE 1=1"
                'Added this when Composite need to be Added. 
                '------Started--------
                If moCompositeData Is Nothing Then
                    ' CompLevel is added here to a new or existing table. The sort on CompLevel
                    ' relies on this column.
                    moCompositeData = cInit.GetBlankDataTable(msTable_composite, cInit.Database, "")
                    ' CompLevel must exist before any rows are merged or selected below, and
                    ' GetComposites_New sorts on it afterwards.
                    moCompositeData.Columns.Add("CompLevel", Type.GetType("System.Int32"))
                Else
                    If Not moCompositeData.Columns.Contains("CompLevel") Then
                        moCompositeData.Columns.Add("CompLevel", Type.GetType("System.Int32"))
                    End If
                End If

                Dim sCommandN As String = sCommand
                'This will Add those Composites, which will meets given specifications( CompFeedtype=Composite or Feed , Source=JALNENEX , ICP Dates).
                For Each oRow As DataRow In oCompositeToGet.Rows
                    oCompositeDt = Nothing

                    ' The database filter uses the composite's own key columns, so each query
                    ' returns every recipe line of one composite.
                    sFeedWhereClause = " AND " & msField_CompName & " = " & moGlobalGen.QuotedString("" & oRow.Item(msField_CompName), False) & _
                                                            " AND " & msField_MillID & " = " & moGlobalGen.QuotedString("" & oRow.Item(msField_MillID), False) & _
                                                            " AND " & msField_SourceID & " = " & moGlobalGen.QuotedString("" & oRow.Item(msField_SourceID), False)
                    'This will Add those Composites within composite if the given property is enable.
                    '------Started--------
                    If mbIncludeCompositewithinComposites Then
                        If Not moCompositeData Is Nothing Then
                            ' The in-memory filter uses the literal column name Name for the
                            ' composite name and the field names for mill and source, so it finds
                            ' the rows of this composite that are already loaded.
                            sFilter = " Name = " & moGlobalGen.QuotedString("" & oRow.Item(msField_CompName), False) & _
                                " AND " & msField_MillID & " = " & moGlobalGen.QuotedString("" & oRow.Item(msField_MillID), False) & _
                                " AND " & msField_SourceID & " = " & moGlobalGen.QuotedString("" & oRow.Item(msField_SourceID), False)

                            oDrArray = moCompositeData.Select(sFilter)
                            'Change condition, Composite level will mentioned only for Composite Level is not Equal to 0
                            If Not oDrArray Is Nothing Then
                                ' A key that is already loaded is not queried again; only the
                                ' level of its rows may change, and oCompositeDt stays Nothing, so
                                ' no nested search starts from it.
                                If oDrArray.Length > 0 Then
                                    For Each oExistRow As DataRow In oDrArray
                                        'Change condition, Composite level will mentioned only for Composite Level is not Equal to 0
                                        If moGlobalGen.CInt1("" & oExistRow.Item("CompLevel")) <> 0 Then
                                            ' Rows whose level is not zero are moved to the
                                            ' current level, so a composite reached again through
                                            ' a deeper path takes the higher level number.
                                            oExistRow.Item("CompLevel") = miCurrentCompLevel
                                        End If
                                    Next
                                Else
                                    oCompositeDt = .GetDataTableUsingDataReader(sCommandN + sFeedWhereClause, msTable_composite)
                                    ' The fetched table lacks CompLevel, so the column is added
                                    ' and filled before the merge; every row of this composite
                                    ' gets the current level.
                                    oCompositeDt.Columns.Add("CompLevel", Type.GetType("System.Int32"))
                                    For Each oRowComp As DataRow In oCompositeDt.Rows
                                        oRowComp.Item("CompLevel") = miCurrentCompLevel
                                    Next
                                    moCompositeData.Merge(oCompositeDt)
                                End If
                            End If
                            ' Marks the requested key as loaded in the shared key list; only the
                            ' first matching row is marked, and keys reached only through nesting
                            ' usually have no row there.
                            oDrArray = moCompositeDataToGet.Select(sFilter)
                            If Not oDrArray Is Nothing Then
                                If oDrArray.Length > 0 Then
                                    oDrArray(0).Item("IsFetched") = "Y"
                                End If
                            End If
                        End If
                    Else
                        ' Without nested loading, rows are merged with no CompLevel value, and the
                        ' nested search below is skipped.
                        oCompositeDt = .GetDataTableUsingDataReader(sCommandN + sFeedWhereClause, msTable_composite)
                        moCompositeData.Merge(oCompositeDt)
                    End If
                    'To avoid an infinte loop in recursive call.
                    '---------Started---------------------'
                    If mbIncludeCompositewithinComposites Then
                        ' oCompositeDt is reset for each request row and set only when rows were
                        ' fetched for it. When the key was already loaded, the nested check is
                        ' skipped.
                        If Not oCompositeDt Is Nothing Then
                            ' Concatenating the Boolean gives the filter text "IsComposite=True",
                            ' which selects the ingredients of this composite that are composites
                            ' themselves.
                            sFilter = "IsComposite=" & True

                            oDrArray = oCompositeDt.Select(sFilter)
                            If Not oDrArray Is Nothing Then
                                If oDrArray.Length > 0 Then
                                    ' For Each takes its enumerator from the array once, so
                                    ' reassigning oDrArray inside the loop does not change which
                                    ' ingredient rows are visited.
                                    For Each oCompRow As DataRow In oDrArray
                                        ' This filter is built from the parent row being
                                        ' processed, not from the ingredient, so it checks whether
                                        ' the parent is marked as loaded in the key list.
                                        sFilter = " Name = " & moGlobalGen.QuotedString("" & oRow.Item(msField_CompName), False) & _
                                                                                                    " AND " & msField_MillID & " = " & moGlobalGen.QuotedString("" & oRow.Item(msField_MillID), False) & _
                                                                                                    " AND " & msField_SourceID & " = " & moGlobalGen.QuotedString("" & oRow.Item(msField_SourceID), False)

                                        oDrArray = moCompositeDataToGet.Select(sFilter)
                                        If Not oDrArray Is Nothing Then
                                            If oDrArray.Length > 0 Then
                                                ' The nested call is made when the parent is marked
                                                ' "Y" or has no row in the key list, and is skipped
                                                ' when it has a row that is not marked.
                                                If "" & oDrArray(0).Item("IsFetched") <> "Y" Then
                                                    bNeedToAddRowCall = False
                                                Else
                                                    bNeedToAddRowCall = True
                                                End If
                                            Else
                                                bNeedToAddRowCall = True
                                            End If

                                            If bNeedToAddRowCall Then
                                                ' The level is raised before each nested call and is
                                                ' not lowered after it, so every nested composite
                                                ' found gets a higher number than any found before
                                                ' it.
                                                miCurrentCompLevel = miCurrentCompLevel + 1
                                                ' Clone copies only the columns, giving a one-row
                                                ' request table with the same layout as the caller's
                                                ' key table.
                                                oCompositeAsFeed = oCompositeToGet.Clone
                                                oNewRow = oCompositeAsFeed.NewRow
                                                With oNewRow
                                                    ' The ingredient's feed name, mill and source become
                                                    ' the composite key of the nested request.
                                                    .Item(msField_CompName) = "" & oCompRow.Item(msField_FeedName)
                                                    .Item(msField_MillID) = "" & oCompRow.Item(msField_FeedMillID)
                                                    .Item(msField_SourceID) = "" & oCompRow.Item(msField_FeedSourceID)
                                                End With
                                                oCompositeAsFeed.Rows.Add(oNewRow)
                                                ' The nested call handles its own exceptions and its
                                                ' result is ignored, so a failure inside it does not
                                                ' stop this loop.
                                                GetCompositeWithSelectedCritera(oCompositeAsFeed)
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                    '----Ended-------'
                Next
                ' Each call, nested ones included, accepts the merged rows before returning.
                moCompositeData.AcceptChanges()
                '----Ended----
                bOKSoFar = True

            End With

        Catch ex As Exception
            bOKSoFar = False
            moException.HandleException(ex)
        Finally
            oCompositeAsFeed = Nothing
            ' Setting the ByVal parameter to Nothing clears only this method's reference, not the
            ' caller's table.
            oCompositeToGet = Nothing
            oNewRow = Nothing
            oDrArray = Nothing
            oCompositeDt = Nothing
            GetCompositeWithSelectedCritera = bOKSoFar
        End Try
    End Function

    ''' <summary>
    ''' Loads composites from a separate Access feed library instead of the shared database and
    ''' reports problem keys through bWrongComposite, which this method only ever sets to True, so
    ''' the caller must reset it beforehand. Besides the composite rows, it gathers matching
    ''' chemical, default and second chemical rows plus one Feeds row per composite, and passes them
    ''' to the library structure routine.
    ''' </summary>
    Public Function GetCompositesFromFeedLibrary(ByRef bWrongComposite As Boolean) As Boolean
        'This private procedure will fetch the composite data from the database and store it in "CompositeDataStructure".
        'This notification message will appear if fetched the wrong Composite in library due to some other processing program which is causing this issue, 
        'with adding this notification message it will helps to fix the issue as and when found or raised using existing code.
        Dim bOKSoFar As Boolean = False
        Dim sCommand As String = ""
        Dim iRow As Integer = 0
        Dim iColumn As Integer = 0
        Dim bDBConnIsOpen As Boolean = False
        Dim sFeedWhereClause As String = ""
        Dim oCompositeDt As DataTable = Nothing
        Dim oDBCompositeFeed As cDatabase = Nothing
        Dim oChemDt As DataTable = Nothing
        Dim oChemJalnenexDt As DataTable = Nothing
        Dim sFCChem As String = ""
        Dim sFCChemJalnenex As String = ""
        Dim sFeedWhere As String = ""
        Dim oFeedDt As DataTable = Nothing
        Dim sFCChem2 As String = ""
        Dim oChemDt2 As DataTable = Nothing
        Dim iCount As Integer = 0
        Dim oNewRow As DataRow = Nothing
        Dim oFBSystemProp As DataTable = Nothing
        Try
            ' A private connection is opened in read mode on the library file at
            ' msJALNENEXLibraryPath, separate from cInit.Database.
            oDBCompositeFeed = New cDatabase
            With oDBCompositeFeed

                .DatabaseType = DataSourceType.Access
                .OpenConnectionToReadData = True
                .MDBPath = msJALNENEXLibraryPath
                .DatabasePassword = "YOUR_DB_PASSWORD"

                ' These four queries get a WHERE clause and a per-key filter appended only on the
                ' key-list path below.
                sCommand = "SELECT * FROM CompositeFeeds "
                sFCChem = "SELECT * FROM CompositeFeeds_Chemical"
                sFCChemJalnenex = "SELECT * FROM CompositeFeeds_DefaultJalnenex"
                sFCChem2 = "SELECT * FROM CompositeFeeds_Chemical_II"
                bDBConnIsOpen = .OpenConnection()

                If bDBConnIsOpen Then
                    'This will pull all the Composites and Composites within Composites of selected Composites from FeedLibrary based on its CompositeName, Source, SourceID and Mill_ID.
                    '----Started----
                    If moCompositeDataToGet Is Nothing Then
                        ' On this path only blank tables are prepared. oChemDt, oChemDt2,
                        ' oChemJalnenexDt and oFeedDt stay Nothing when passed on.
                        If moFeedDataToGetComposite Is Nothing Then
                            moCompositeData = .GetDataTableUsingDataReader(sCommand, msTable_composite)
                        Else
                            If moCompositeData Is Nothing Then
                                ' Retrieve the table structure to hold the data.
                                moCompositeData = cInit.GetBlankDataTable(msTable_composite, cInit.Database, "")
                            Else
                                moCompositeData.Rows.Clear()
                            End If
                        End If
                    Else
                        ' An empty key list loads nothing and leaves the side tables as Nothing.
                        If moCompositeDataToGet.Rows.Count > 0 Then
                            If Not moCompositeDataToGet.Columns.Contains("WrongComposite") Then
                                ' WrongComposite records the outcome for each requested key: "F"
                                ' found, "T" no composite rows, "X" more than one Feeds row.
                                moCompositeDataToGet.Columns.Add("WrongComposite")
                            End If
                            If moCompositeData Is Nothing Then
                                ' Retrieve the table structure to hold the data.
                                moCompositeData = cInit.GetBlankDataTable("CompositeFeeds", oDBCompositeFeed, "")
                                oChemDt = cInit.GetBlankDataTable("CompositeFeeds_Chemical", oDBCompositeFeed, "")
                                oChemJalnenexDt = cInit.GetBlankDataTable("CompositeFeeds_DefaultJalnenex", oDBCompositeFeed, "")
                                oChemDt2 = cInit.GetBlankDataTable("CompositeFeeds_Chemical_II", oDBCompositeFeed, "")
                                oFeedDt = cInit.GetBlankDataTable("Feeds", oDBCompositeFeed, "")
                            Else
                                moCompositeData.Rows.Clear()
                                oChemDt = cInit.GetBlankDataTable("CompositeFeeds_Chemical", oDBCompositeFeed, "")
                                oChemJalnenexDt = cInit.GetBlankDataTable("CompositeFeeds_DefaultJalnenex", oDBCompositeFeed, "")
                                oChemDt2 = cInit.GetBlankDataTable("CompositeFeeds_Chemical_II", oDBCompositeFeed, "")
                                oFeedDt = cInit.GetBlankDataTable("Feeds", oDBCompositeFeed, "")
                            End If
                            ' " WHERE " is appended once, outside the loop, because the per-key
                            ' filter below starts directly with its first condition.
                            sCommand = sCommand & " WHERE "
                            sFCChem = sFCChem & " WHERE "
                            sFCChemJalnenex = sFCChemJalnenex & " WHERE "
                            sFCChem2 = sFCChem2 & " WHERE "
                            sFeedWhere = "SELECT * FROM Feeds"

                            For Each oRow As DataRow In moCompositeDataToGet.Rows
                                ' A library composite is identified by four values: name, Source,
                                ' SourceID and Mill_ID.
                                sFeedWhereClause = "CompositeName = " & moGlobalGen.QuotedString("" & oRow.Item(msField_CompName), False) & _
                                " AND Source = " & moGlobalGen.QuotedString("" & oRow.Item("Source"), False) & _
                                " AND SourceID = " & moGlobalGen.QuotedString("" & oRow.Item(msField_SourceID), False) & _
                                " AND Mill_ID = " & moGlobalGen.QuotedString("" & oRow.Item(msField_MillID), False)

                                oCompositeDt = .GetDataTableUsingDataReader(sCommand & sFeedWhereClause, msTable_composite)
                                ' Side-table rows are fetched only for composites that exist,
                                ' using the same four-value filter.
                                If oCompositeDt.Rows.Count > 0 Then
                                    oRow.Item("WrongComposite") = "F"
                                    moCompositeData.Merge(oCompositeDt)
                                    oCompositeDt = .GetDataTableUsingDataReader(sFCChem & sFeedWhereClause, msTable_composite)
                                    oChemDt.Merge(oCompositeDt)
                                    oCompositeDt = .GetDataTableUsingDataReader(sFCChemJalnenex & sFeedWhereClause, msTable_composite)
                                    oChemJalnenexDt.Merge(oCompositeDt)
                                    oCompositeDt = .GetDataTableUsingDataReader(sFCChem2 & sFeedWhereClause, msTable_composite)
                                    oChemDt2.Merge(oCompositeDt)

                                    'Referential integrity, which avoids orphan composite feeds.
                                    'If such orphan composite feed is encountered in the DB, then a row for it in added in the Feeds table - SELECT * FROM Feeds 
                                    sFeedWhereClause = " WHERE FeedName = " & moGlobalGen.QuotedString("" & oRow.Item(msField_CompName), False) & _
                                                                " AND Source = " & moGlobalGen.QuotedString("" & oRow.Item("Source"), False) & _
                                                                " AND SourceID = " & moGlobalGen.QuotedString("" & oRow.Item(msField_SourceID), False) & _
                                                                " AND Mill_ID = " & moGlobalGen.QuotedString("" & oRow.Item(msField_MillID), False)
                                    ' The Feeds table uses FeedName instead of CompositeName, so
                                    ' the filter is rebuilt and now carries its own " WHERE ".
                                    oCompositeDt = .GetDataTableUsingDataReader(sFeedWhere & sFeedWhereClause, "CompositeAsFeed")
                                    ' More than one Feeds row for one composite key is treated as
                                    ' a wrong composite; its recipe and chemical rows have already
                                    ' been merged and stay loaded.
                                    If oCompositeDt.Rows.Count > 1 Then
                                        'Stop the processing and give the operator an error message letting the operator know some wrong composite has been added to the library.
                                        '----Started---
                                        bWrongComposite = True
                                        oRow.Item("WrongComposite") = "X"
                                        ' The key's name and source ID are written to the log,
                                        ' which ShowLogFile can display later.
                                        WriteNotFoundCompositesToLog(CStr(oRow.Item(msField_CompName)), CStr(oRow.Item(msField_SourceID)))
                                    Else
                                        ' With no Feeds row, one is built from the request row so
                                        ' the composite still has a matching feed record; this
                                        ' needs every copied column to exist in the request table.
                                        If oCompositeDt.Rows.Count = 0 Then
                                            oNewRow = oFeedDt.NewRow
                                            oNewRow.Item(msField_FeedName) = oRow.Item(msField_CompName)
                                            oNewRow.Item("Source") = oRow.Item("Source")
                                            oNewRow.Item(msField_SourceID) = oRow.Item(msField_SourceID)
                                            oNewRow.Item(msField_MillID) = oRow.Item(msField_MillID)
                                            oNewRow.Item(msJALNENEX_ID) = oRow.Item(msJALNENEX_ID)
                                            oNewRow.Item(msJALNENEX_Name) = oRow.Item(msJALNENEX_Name)
                                            oNewRow.Item(msJALNENEX_CreateDate) = oRow.Item(msJALNENEX_CreateDate)
                                            oNewRow.Item(msFeedLab) = oRow.Item(msFeedLab)
                                            oNewRow.Item(msFeedLabSampleID) = oRow.Item(msFeedLabSampleID)
                                            oNewRow.Item(msSampleSubmissionDate) = oRow.Item(msSampleSubmissionDate)
                                            oNewRow.Item("TAG_ID") = oRow.Item("TAG_ID")
                                            oNewRow.Item("ALT_ID_1") = oRow.Item("ALT_ID_1")
                                            oNewRow.Item("ALT_ID_2") = oRow.Item("ALT_ID_2")
                                            oNewRow.Item("ALT_ID_3") = oRow.Item("ALT_ID_3")
                                            oNewRow.Item("ALT_ID_4") = oRow.Item("ALT_ID_4")
                                            oNewRow.Item("Product_Type") = oRow.Item("Product_Type")
                                            ' The synthesized row is always typed as "Composite".
                                            oNewRow.Item("FeedType") = "Composite"
                                            oFeedDt.Rows.Add(oNewRow)
                                        Else
                                            ' Exactly one Feeds row is the expected case and is
                                            ' copied into the collected feeds table.
                                            oFeedDt.Merge(oCompositeDt)
                                        End If
                                    End If
                                Else
                                    bWrongComposite = True
                                    ' No composite rows for a requested key also counts as wrong;
                                    ' nothing is merged for it.
                                    oRow.Item("WrongComposite") = "T"
                                    WriteNotFoundCompositesToLog(CStr(oRow.Item(msField_CompName)), CStr(oRow.Item(msField_SourceID)))
                                    '----Ended---
                                End If
                            Next
                            moCompositeData.AcceptChanges()
                        End If
                    End If
                    '----Ended----
                    'Check for error.
                    If .ErrorMsg = "" Then
                        ' The error check runs before the version query below, so a failure of
                        ' that query does not change the result.
                        bOKSoFar = True
                        If Not moCompositeData Is Nothing AndAlso Not moCompositeData.Columns.Contains(msField_CompositeIndex) Then
                            moCompositeData.Columns.Add(msField_CompositeIndex, Type.GetType("System.Int32"))
                        End If
                    Else
                        bOKSoFar = False
                    End If
                    'Added this code to get the version property
                    '----Started----
                    oFBSystemProp = .GetDataTableUsingDataReader("SELECT * FROM Feedbank_Properties", "Feedbank_Properties")
                    If Not oFBSystemProp Is Nothing Then
                        If oFBSystemProp.Rows.Count > 0 Then
                            mnFBVersion = oFBSystemProp.Rows(0).Item("Feedbank_Version")
                        End If
                    End If
                    '----Ended---
                    'Close the connection.
                    .CloseConnection()
                    bDBConnIsOpen = False
                End If
            End With
            ' The reference is dropped after the normal close; if an exception is thrown earlier,
            ' the Finally block still holds it and can close the connection.
            oDBCompositeFeed = Nothing
            If bOKSoFar Then
                ' Records whether the loaded composite table carries a mill column, for use by
                ' code that reads mbMillIDFieldIsPresentInLibrary.
                If Not moCompositeData Is Nothing AndAlso moCompositeData.Columns.Contains(msField_MillID) Then
                    mbMillIDFieldIsPresentInLibrary = True
                Else
                    mbMillIDFieldIsPresentInLibrary = False
                End If
                'Now assign this data to a structure.
                bOKSoFar = AssignDataToStructureFromLiabrary(oChemDt, oChemDt2, oChemJalnenexDt, oFeedDt)
            End If

        Catch ex As Exception
            bOKSoFar = False
            msErrorMessage = GetLangString(75)
            moException.HandleException(ex)
        Finally
            ' Closes the library connection only when an exception left it open.
            If bDBConnIsOpen AndAlso Not oDBCompositeFeed Is Nothing Then oDBCompositeFeed.CloseConnection()
            GetCompositesFromFeedLibrary = bOKSoFar
        End Try

    End Function

    ''' <summary>
    ''' Shows the log that WriteNotFoundCompositesToLog writes to, and does nothing when no log
    ''' object exists.
    ''' </summary>
    Public Sub ShowLogFile()
        Try
            If Not moLogDetls Is Nothing Then
                moLogDetls.ShowLogFile()
            End If

        Catch ex As Exception
            ' Errors while showing the log are passed to the shared handler and are not raised to
            ' the caller.
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

End Class
