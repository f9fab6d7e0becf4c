Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

''' <summary>
''' Maintains the UserFeedbankDetails list and rewrites feeds whose Name starts with spaces. Each
''' public method opens its own connection and closes it before returning.
''' </summary>
Public Class cJALNENEXUserFeedbankDetails
    ''' <summary>
    ''' These table names are concatenated straight into SQL text, so each must stay a valid table
    ''' identifier.
    ''' </summary>
    Private Const ms_Feeds = "Feeds"

    Private Const ms_Feeds_Data_1 = "Feeds_Data_1"

    Private Const ms_Feeds_Data_2 = "Feeds_Data_2"

    Private Const ms_Feeds_Data_3 = "Feeds_Data_3"

    Private Const ms_Default_Jalnenex = "Default_Jalnenex"

    Private Const ms_Composite_Feeds = "Composite_Feeds"

    Private Const ms_Composite_Feeds_Data = "Composite_Feeds_Data"

    Private Const ms_Name = "Name"

    Private Const ms_SourceID = "SourceID"

    Private Const ms_Mill_ID = "Mill_ID"

#Region "Local Variables"
    Private moGlobalGen As PriroZo.cGlobalGen = Nothing
    Private moException As New PriroZo.cException
    ''' <summary>
    ''' Filled by GetJALNENEXUserFeedbanks. SaveJALNENEXUserFeedbanks writes only its pending
    ''' changes, so calling AcceptChanges on it before saving leaves nothing to save.
    ''' </summary>
    Private moData_UserFeedbank As DataTable = Nothing

    Private mocDatabase As PriroZo.cDatabase = Nothing
    Private mocUFBDatabase As PriroZo.cDatabase = Nothing
    Private msFeedbankFolderPath As String = ""
    Private msErrorMsg As String = ""
    Private msUserFeedBankNameSelected As String = ""

    ''' <summary>
    ''' Filled by GetAndDeleteFeedsData just before the matching rows are deleted.
    ''' InsertInAllFeedsTables reinserts from these, so until the transaction commits they are the
    ''' only copy of the deleted rows.
    ''' </summary>
    Private moData_Feeds As DataTable = Nothing
    Private moData_Feeds_Data_1 As DataTable = Nothing
    Private moData_Feeds_Data_2 As DataTable = Nothing
    Private moData_Feeds_Data_3 As DataTable = Nothing
    Private moData_Feeds_DefaultJalnenex As DataTable = Nothing
    Private moData_Composite_Feeds As DataTable = Nothing
    Private moData_Composite_Feeds_Data As DataTable = Nothing
#End Region

#Region "Properties"

    ''' <summary>
    '''    Sets the database instance
    ''' </summary>
    ''' <param name="Value"></param>
    ''' <remarks></remarks>
    Public WriteOnly Property Database() As PriroZo.cDatabase
        Set(ByVal Value As PriroZo.cDatabase)
            mocDatabase = Value
        End Set
    End Property

    Public WriteOnly Property FeedbankFolderLocation() As String
        Set(ByVal Value As String)
            msFeedbankFolderPath = Value
        End Set
    End Property

    ''' <summary>
    '''   Property to the User Feedbank Details DataTable opened by this Class
    ''' </summary>
    ''' <value></value>
    ''' <returns>
    '''    User Feedbank Details DataTable opened by this Class 
    ''' </returns>
    ''' <remarks></remarks>
    Public Property UserFeedbankData() As DataTable
        Get
            Return moData_UserFeedbank
        End Get
        Set(ByVal Value As DataTable)
            moData_UserFeedbank = Value
        End Set
    End Property

    Public WriteOnly Property UserFeedBankNameSelected() As String
        Set(ByVal Value As String)
            msUserFeedBankNameSelected = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = msErrorMsg
        End Get
    End Property

#End Region

#Region "Methods For Version 6.7.32B1"
    ''' <summary>
    ''' Get data in all the tables that contains leading space 
    ''' </summary>
    ''' <param name="sTable">Table whose schema is required</param>
    ''' <param name="sWhere">Where Condition</param>
    ''' <returns>Updated DataTable containing schema and data</returns>
    ''' <remarks></remarks>
    Private Function GetFeedsTables(ByVal sTable As String, ByVal sWhere As String) As DataTable
        ' Reads every row of sTable that matches sWhere. The table, or Nothing, is returned even
        ' when ErrorMsg is set, and callers test only for Nothing.
        Dim oDataTable As DataTable = Nothing
        Dim sSql As String = ""
        Dim bSuccess As Boolean = False

        Try
            With mocDatabase
                ' sWhere is appended as given; callers build it with values already passed through
                ' QuotedString.
                sSql = "Select * from " & sTable & " where " & sWhere

                oDataTable = .GetDataTableUsingDataReader(sSql, ms_Feeds)

                If .ErrorMsg <> "" Then
                    msErrorMsg = .ErrorMsg
                    bSuccess = False
                Else
                    If oDataTable IsNot Nothing Then
                        bSuccess = True
                    End If
                End If

            End With

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' Runs on every path, so an exception during the read returns Nothing instead of
            ' propagating.
            GetFeedsTables = oDataTable
        End Try

    End Function

    ''' <summary>
    ''' Remove leading space and insert data in tables without leading space
    ''' </summary>
    ''' <param name="oDataTable">Table which needs to be updated</param>
    ''' <returns>True/False</returns>
    ''' <remarks></remarks>
    Private Function InsertWithoutLeadingSpace(ByVal oDataTable As DataTable, ByVal sTableName As String) As Boolean
        ' Writes every row of oDataTable back to sTableName with Name left-trimmed, and also
        ' FeedName for Composite_Feeds. Rows are saved one at a time. The result is False if any
        ' save fails, and True for an empty table.
        Dim oDataRow As DataRow
        Dim bInserted As Boolean = True
        Dim oTempDatatable As DataTable = Nothing
        Dim oChangedTable As DataTable = Nothing
        Dim bDone As Boolean = False

        Try
            With mocDatabase
                ' Clone copies the schema only, so the temp table starts empty but has the columns
                ' Save_To_Database expects.
                oTempDatatable = oDataTable.Clone

                For Each dRow As Object In oDataTable.Rows

                    If sTableName = ms_Composite_Feeds Then
                        ' Composite_Feeds rows were deleted by a condition on FeedName as well, so
                        ' that column is trimmed too.
                        dRow("FeedName") = LTrim(dRow("FeedName"))
                    End If

                    ' Trims the source row in place, so oDataTable itself now holds the trimmed
                    ' values.
                    dRow(ms_Name) = LTrim(dRow(ms_Name))

                    oDataRow = oTempDatatable.NewRow
                    oDataRow = DirectCast(dRow, System.Data.DataRow)
                    ' Marks the rows copied in earlier passes Unchanged before the next one is
                    ' added, so GetChanges returns only this pass's row. Example: three source
                    ' rows give three saves of one row each.
                    oTempDatatable.AcceptChanges()
                    ' A DataRow can belong to only one table, so its values are copied through
                    ' ItemArray into a new row, which is in Added state and so counts as a change.
                    oTempDatatable.Rows.Add(oDataRow.ItemArray)

                    oChangedTable = oTempDatatable.GetChanges

                    If oTempDatatable IsNot Nothing Then
                        oChangedTable = oTempDatatable.GetChanges
                        If oChangedTable IsNot Nothing Then
                            If oChangedTable.Rows.Count > 0 Then
                                bInserted = .Save_To_Database(oChangedTable, "select * from " & sTableName) And bInserted
                                oChangedTable.AcceptChanges()
                            End If
                        End If
                    End If

                Next

            End With

        Catch ex As Exception
            bInserted = False
            moException.HandleException(ex)
        Finally
            InsertWithoutLeadingSpace = bInserted
        End Try

    End Function

    ''' <summary>
    ''' Adds the rows read for one feed to those read for the feeds before it. A read that failed
    ''' (Nothing) throws, so the caller fails before it deletes rows it could not keep.
    ''' </summary>
    Private Function Gather(ByVal oAll As DataTable, ByVal oRows As DataTable) As DataTable
        If oRows Is Nothing Then Throw New DataException(msErrorMsg)
        If oAll Is Nothing Then Return oRows
        oAll.Merge(oRows)
        Return oAll
    End Function

    ''' <summary>
    ''' Delete data from all the tables that contains feed name with leading space       
    ''' </summary>
    ''' <param name="sSql"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetAndDeleteFeedsData(ByVal sSql As String) As Object
        ' For each Feeds row whose Name starts with spaces, caches the matching rows of the
        ' related tables and then deletes them together with the Feeds row. It must run inside the
        ' caller's open connection and transaction, and moGlobalGen must already exist. It returns
        ' False when no such feed exists or a read or delete fails.
        Dim sWhere As String = ""
        Dim bSuccess As Boolean = False

        Try
            With mocDatabase
                ' moData_Feeds keeps the untrimmed Feeds rows for InsertInAllFeedsTables.
                moData_Feeds = .GetDataTableUsingDataReader(sSql, ms_Feeds)

                If .ErrorMsg <> "" Then
                    msErrorMsg = .ErrorMsg
                    bSuccess = False
                Else
                    If moData_Feeds IsNot Nothing Then
                        If moData_Feeds.Rows.Count > 0 Then
                            bSuccess = True
                            ' The related rows of every feed are gathered, starting empty.
                            moData_Feeds_Data_1 = Nothing
                            moData_Feeds_Data_2 = Nothing
                            moData_Feeds_Data_3 = Nothing
                            moData_Feeds_DefaultJalnenex = Nothing
                            moData_Composite_Feeds = Nothing
                            moData_Composite_Feeds_Data = Nothing
                            ' For each feed, the condition selects rows with the same Mill_ID and
                            ' SourceID whose stored Name starts with spaces.
                            For Each dRow As Object In moData_Feeds.Rows
                                'Add where condition
                                sWhere = "Name <> ltrim(Name) and ltrim(Name) = " & moGlobalGen.QuotedString(dRow(ms_Name), False) & " and Mill_ID=" & moGlobalGen.QuotedString(dRow(ms_Mill_ID), False) & " and SourceID = " & moGlobalGen.QuotedString(dRow(ms_SourceID), False)

                                ' Every related table is read before any delete runs, because
                                ' these reads are what gets put back later.
                                moData_Feeds_Data_1 = Gather(moData_Feeds_Data_1, GetFeedsTables(ms_Feeds_Data_1, sWhere))
                                moData_Feeds_Data_2 = Gather(moData_Feeds_Data_2, GetFeedsTables(ms_Feeds_Data_2, sWhere))
                                moData_Feeds_Data_3 = Gather(moData_Feeds_Data_3, GetFeedsTables(ms_Feeds_Data_3, sWhere))
                                moData_Feeds_DefaultJalnenex = Gather(moData_Feeds_DefaultJalnenex, GetFeedsTables(ms_Default_Jalnenex, sWhere))
                                moData_Composite_Feeds = Gather(moData_Composite_Feeds, GetFeedsTables(ms_Composite_Feeds, sWhere))
                                moData_Composite_Feeds_Data = Gather(moData_Composite_Feeds_Data, GetFeedsTables(ms_Composite_Feeds_Data, sWhere))

                                ' Feeds shares this condition and is deleted last, after the four
                                ' tables that use it.
                                bSuccess = DeleteRecordsFromTables(ms_Feeds_Data_1, sWhere) And bSuccess
                                bSuccess = DeleteRecordsFromTables(ms_Feeds_Data_2, sWhere) And bSuccess
                                bSuccess = DeleteRecordsFromTables(ms_Feeds_Data_3, sWhere) And bSuccess
                                bSuccess = DeleteRecordsFromTables(ms_Default_Jalnenex, sWhere) And bSuccess
                                bSuccess = DeleteRecordsFromTables(ms_Feeds, sWhere) And bSuccess

                                ' Composite_Feeds additionally requires FeedName to start with
                                ' spaces and to trim to the feed's name.
                                sWhere = "Name <> ltrim(Name) and FeedName <> ltrim(FeedName) and ltrim(FeedName) = " & moGlobalGen.QuotedString(dRow(ms_Name), False) & " and Mill_ID=" & moGlobalGen.QuotedString(dRow(ms_Mill_ID), False) & " and SourceID = " & moGlobalGen.QuotedString(dRow(ms_SourceID), False)

                                bSuccess = DeleteRecordsFromTables(ms_Composite_Feeds, sWhere) And bSuccess

                                ' Restores the Name-only condition replaced above, the same one
                                ' used to read Composite_Feeds_Data.
                                sWhere = "Name <> ltrim(Name) and ltrim(Name) = " & moGlobalGen.QuotedString(dRow(ms_Name), False) & " and Mill_ID=" & moGlobalGen.QuotedString(dRow(ms_Mill_ID), False) & " and SourceID = " & moGlobalGen.QuotedString(dRow(ms_SourceID), False)

                                bSuccess = DeleteRecordsFromTables(ms_Composite_Feeds_Data, sWhere) And bSuccess

                            Next

                        Else
                            ' When no feed needs trimming, the result stays False, so the caller
                            ' rolls back and reports this message.
                            msErrorMsg = GetLangString(15)
                        End If
                    End If
                End If

            End With

        Catch ex As Exception
            bSuccess = False
        Finally
            GetAndDeleteFeedsData = bSuccess
        End Try

    End Function

    ''' <summary>
    ''' Remove leading space and insert feed name in feed table in registry 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function InsertInAllFeedsTables(ByVal sSql As String) As Object
        ' For each cached Feeds row, saves a left-trimmed copy to Feeds and then reinserts the
        ' cached related rows. Returns False if any of these saves fails.
        Dim oDataRow As DataRow
        Dim oChangedTable As DataTable = Nothing
        Dim oTempDatatable As DataTable = Nothing
        Dim bSuccess As Boolean = True

        Try
            With mocDatabase
                ' A fresh clone is made for each feed, so GetChanges holds only the single row
                ' added in that pass.
                For Each dRow As Object In moData_Feeds.Rows
                    'Remove Feedname with Leading spaces by updating it with trimmed values 
                    oTempDatatable = moData_Feeds.Clone
                    dRow(ms_Name) = LTrim(dRow(ms_Name))

                    oDataRow = oTempDatatable.NewRow
                    oDataRow = DirectCast(dRow, System.Data.DataRow)
                    oTempDatatable.Rows.Add(oDataRow.ItemArray)

                    oChangedTable = oTempDatatable.GetChanges

                    If oChangedTable IsNot Nothing Then
                        'If row is inserted after replacement
                        If oChangedTable.Rows.Count > 0 Then
                            ' The Feeds row is written before its related rows, the reverse of the
                            ' delete order.
                            bSuccess = .Save_To_Database(oChangedTable, "select * from Feeds") And bSuccess
                            oChangedTable.AcceptChanges()
                        End If
                    End If

                Next

                    'Inserting data from Feed tables into Database table after removing feed name containing leading spaces ---start---------

                    If moData_Feeds_Data_1 IsNot Nothing Then
                        ' GetAndDeleteFeedsData fails on a related table that could not be read, so none
                        ' is Nothing here.
                        bSuccess = InsertWithoutLeadingSpace(moData_Feeds_Data_1, ms_Feeds_Data_1) And bSuccess
                    End If

                    If moData_Feeds_Data_2 IsNot Nothing Then
                        bSuccess = InsertWithoutLeadingSpace(moData_Feeds_Data_2, ms_Feeds_Data_2) And bSuccess
                    End If

                    If moData_Feeds_Data_3 IsNot Nothing Then
                        bSuccess = InsertWithoutLeadingSpace(moData_Feeds_Data_3, ms_Feeds_Data_3) And bSuccess
                    End If

                    If moData_Feeds_DefaultJalnenex IsNot Nothing Then
                        bSuccess = InsertWithoutLeadingSpace(moData_Feeds_DefaultJalnenex, ms_Default_Jalnenex) And bSuccess
                    End If

                    If moData_Composite_Feeds IsNot Nothing Then
                        bSuccess = InsertWithoutLeadingSpace(moData_Composite_Feeds, ms_Composite_Feeds) And bSuccess
                    End If

                    If moData_Composite_Feeds_Data IsNot Nothing Then
                        bSuccess = InsertWithoutLeadingSpace(moData_Composite_Feeds_Data, ms_Composite_Feeds_Data) And bSuccess
                    End If

            End With

        Catch ex As Exception
            bSuccess = False
        Finally
            InsertInAllFeedsTables = bSuccess
        End Try

    End Function

    ''' <summary>
    ''' Delete information from all tables except Feeds table that contains feed with name containing leading space or multiple space
    ''' </summary>
    ''' <param name="sTable">Name of table</param>
    ''' <param name="sWhere">where condition</param>
    ''' <returns>True/False</returns>
    ''' <remarks></remarks>
    Private Function DeleteRecordsFromTables(ByVal sTable As String, ByVal sWhere As String) As Boolean
        ' Deletes every row of sTable that matches sWhere. Success means only that ErrorMsg stayed
        ' empty, so deleting zero rows also succeeds. An exception returns False.
        Dim bSuccess As Boolean = False
        Dim sSql As String = ""

        Try
            With mocDatabase
                sSql = "DELETE FROM " & sTable & " where " & sWhere

                .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSql)

                If .ErrorMsg = "" Then
                    bSuccess = True
                Else
                    bSuccess = False
                    msErrorMsg = .ErrorMsg
                End If

            End With
        Catch ex As Exception
        Finally
            DeleteRecordsFromTables = bSuccess
        End Try

    End Function
#End Region

#Region "Methods"

    ''' <summary>
    ''' Open and loads a list of User Feedbanks Details from the UserFeedbankDetails Table in the UserFeedbankDetails database
    ''' </summary>
    ''' <returns>
    '''    True if the list of User Feedbanks Details was successfuly 
    '''   loaded, else False
    ''' </returns>
    ''' <remarks></remarks>
    Public Function GetJALNENEXUserFeedbanks() As Boolean
        ' Returns False with no message when Database is not set. The connection is closed in
        ' Finally only if this call opened it.
        Dim bSuccess As Boolean = False
        Dim sSQL As String = ""
        Dim bConnOpen As Boolean = False

        Try
            If mocDatabase Is Nothing = False Then

                sSQL = "SELECT * FROM UserFeedbankDetails"
                With mocDatabase
                    If .OpenConnection Then
                        bConnOpen = True

                        ' Replaces any earlier list, discarding its unsaved changes.
                        moData_UserFeedbank = .GetDataTableUsingDataReader(sSQL, "UserFeedbanks")

                        If moData_UserFeedbank IsNot Nothing Then
                            bSuccess = True
                        Else
                            bSuccess = False
                            msErrorMsg = .ErrorMsg
                        End If
                    Else
                        bSuccess = False
                        msErrorMsg = .ErrorMsg
                    End If

                End With

            End If

        Catch ex As Exception
            bSuccess = False
            moException.HandleException(ex)
        Finally
            If bConnOpen Then
                mocDatabase.CloseConnection()
                bConnOpen = False
            End If
            GetJALNENEXUserFeedbanks = bSuccess
        End Try

    End Function

    ''' <summary>
    ''' Saves the User Feedbank Details into the database
    ''' </summary>
    ''' <returns>
    '''   True if the User Feedbank Details DataTable in this
    '''   Object was saved to the database, else false 
    ''' </returns>
    ''' <remarks></remarks>
    Public Function SaveJALNENEXUserFeedbanks() As Boolean
        ' Saves only the added, modified and deleted rows, in one transaction that commits only
        ' when ErrorMsg stays empty. With no pending changes it returns True without opening a
        ' connection. With no Database or no loaded list it returns False.
        Dim bSuccess As Boolean = False
        Dim bBeginTrans As Boolean = False
        Dim bConnOpen As Boolean = False
        Dim oDataTable As DataTable = Nothing
        Dim sSQL As String = ""

        Try

            If mocDatabase Is Nothing = False Then

                If moData_UserFeedbank Is Nothing = False Then

                    ' GetChanges returns Nothing when there is nothing to save.
                    oDataTable = moData_UserFeedbank.GetChanges

                    If oDataTable Is Nothing = False Then

                        sSQL = "SELECT * FROM UserFeedbankDetails"
                        With mocDatabase
                            If .OpenConnection Then
                                bConnOpen = True
                                bBeginTrans = .BeginTrans()
                                ' Success is judged by ErrorMsg, not by the return value of
                                ' Save_To_Database.
                                .Save_To_Database(oDataTable, sSQL)
                                If .ErrorMsg = "" Then
                                    bSuccess = True
                                Else
                                    bSuccess = False
                                    msErrorMsg = .ErrorMsg
                                End If
                            Else
                                bSuccess = False
                                msErrorMsg = .ErrorMsg
                            End If

                        End With
                    Else

                        'No changes to save.....return True
                        bSuccess = True

                    End If

                End If
            End If
        Catch ex As Exception
            bSuccess = False
            moException.HandleException(ex)
        Finally
            ' The transaction is committed or rolled back before the connection closes, and only
            ' when BeginTrans reported that it started.
            If bConnOpen Then

                If bBeginTrans Then
                    If bSuccess Then
                        mocDatabase.CommitTrans()
                    Else
                        mocDatabase.RollbackTrans()
                    End If
                    bBeginTrans = False
                End If

                mocDatabase.CloseConnection()
                bConnOpen = False
            End If
            SaveJALNENEXUserFeedbanks = bSuccess
        End Try

    End Function

    ''' <summary>
    '''   Deletes existing user feedbank details from UserFeedbankDetails table if any
    ''' </summary>
    ''' <returns>
    '''   Bool
    ''' </returns>
    ''' <remarks></remarks>
    Public Function DeleteExistingJALNENEXUserFeedbankDetails() As Boolean
        ' Removes every row of UserFeedbankDetails; the table itself remains.
        Dim bSuccess As Boolean = False
        Dim bConnOpen As Boolean = False
        Dim bBeginTrans As Boolean = False
        Dim sSQL As String = ""

        Try
            With mocDatabase
                If .OpenConnection Then
                    bConnOpen = True
                    bBeginTrans = .BeginTrans()
                    sSQL = "DELETE FROM UserFeedbankDetails"

                    .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)

                    If .ErrorMsg = "" Then
                        bSuccess = True
                    Else
                        bSuccess = False
                    End If
                Else
                    bSuccess = False
                    msErrorMsg = .ErrorMsg
                End If

            End With
        Catch ex As Exception
            bSuccess = False
            moException.HandleException(ex)
        Finally
            If bConnOpen Then

                If bBeginTrans Then
                    If bSuccess Then
                        mocDatabase.CommitTrans()
                    Else
                        mocDatabase.RollbackTrans()
                    End If
                    bBeginTrans = False
                End If

                mocDatabase.CloseConnection()
                bConnOpen = False
            End If
            DeleteExistingJALNENEXUserFeedbankDetails = bSuccess
        End Try

    End Function

    ''' <summary>
    ''' Remove leading space from feeds
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateFeedNamesWithLeadingSpace() As Boolean
        ' Trims leading spaces from feed names by deleting each affected feed and its related rows
        ' and then inserting trimmed copies, all in one transaction. If no feed needs trimming, a
        ' read or delete fails or a trimmed copy cannot be inserted, the transaction is rolled back
        ' and False is returned.
        Dim sMsg As String = ""
        Dim bSuccess As Boolean = False
        Dim sSql As String = ""
        Dim bBeginTrans As Boolean = False

        Try
            ' GetAndDeleteFeedsData quotes values through moGlobalGen, so it has to exist before
            ' that call.
            moGlobalGen = New PriroZo.cGlobalGen
            If mocDatabase Is Nothing = False Then

                sSql = "Select * from Feeds where Name <> ltrim(Name)"

                With mocDatabase
                    If .OpenConnection Then
                        .BeginTrans()
                        bBeginTrans = True

                        ' InsertInAllFeedsTables reinserts only what this call cached, so it must
                        ' run second.
                        bSuccess = GetAndDeleteFeedsData(sSql)
                        If bSuccess = True Then
                            bSuccess = InsertInAllFeedsTables(sSql)
                        End If
                        If bSuccess = True Then
                            .CommitTrans()
                        Else
                            If bBeginTrans = True Then
                                mocDatabase.RollbackTrans()
                            End If
                            sMsg = msErrorMsg
                        End If
                    Else
                        sMsg = .ErrorMsg
                    End If
                End With

            End If
        Catch ex As Exception
            If bBeginTrans = True Then
                mocDatabase.RollbackTrans()
            End If

            bSuccess = False
            moException.HandleException(ex)
        Finally
            ' bBeginTrans is set only after OpenConnection succeeds, so it also marks that there
            ' is a connection to close.
            If bBeginTrans = True Then
                mocDatabase.CloseConnection()
            End If
            UpdateFeedNamesWithLeadingSpace = bSuccess
        End Try

    End Function
#End Region

End Class
