' Runs one-time schema and data upgrades on the application database, one function per upgrade.
' Each function opens the database from LanriVex.cInit.Database and reads a flag key from DBInfo.
' If the flag's value is not "TRUE", it runs its SQL steps in order, each only if the one before
' it succeeded. These steps copy a column and drop the old one, or insert default product types
' and set default Product_Type values. It then loads DBInfo into a DataTable, stamps the DBDate
' row, adds the flag row and saves the changes, so the next run skips the upgrade. Every function
' returns a Boolean and reports failures through its ByRef sErrorMsg.
Imports PriroZo
Imports PriroZo.cImages
Imports ElsaNix

Partial Public Module mGlobal

#Region "Enum and Constants"

#End Region '======================================================================Member Variables


#Region "Functions"

#Region "Database Upgrade Functions"


#Region "Alter Feeds table for Feeds_Composites synching"

    ''' <summary>
    ''' Altering table Feeds for Feeds_Composites syncing of feeds
    ''' </summary>
    Private Function AlterFeedsTableMFFeed_JALNENEX_ID(ByRef sErrorMsg As String) As Boolean

        ' Runs once per database. It copies Feed_JALNENEX_ID into JALNENEX_SourceID on Feeds,
        ' drops the old column, then stores the "AlterFeedsTbl" flag and refreshes DBDate. It
        ' returns True when the work is done now or was done before. On a database error it
        ' returns False and fills sErrorMsg; an exception also returns False but leaves sErrorMsg
        ' unchanged.
        Dim bSuccess As Boolean = False
        ' Holds the whole DBInfo table after the schema steps succeed, so the DBDate edit and the
        ' new flag row can be saved together in one call.
        Dim oData As DataTable
        Dim oDBRows() As DataRow
        Dim oDBRow As DataRow
        Dim sSQLString As String = ""
        Dim sDBValue As String = ""
        oData = Nothing
        Dim sUpdateDate As String = ""

        Try
            ' The database object is opened and closed inside this call; nothing here keeps the
            ' connection open between upgrade steps.
            Dim oDatabase As cDatabase = LanriVex.cInit.Database

            'If DBInfo is there in Database it will be opened 
            If oDatabase.OpenConnection = True Then

                'Alter Feeds table
                sSQLString = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("AlterFeedsTbl", False)
                ' Prefixing "" turns a missing DBInfo row (a Nothing scalar) into an empty string,
                ' so Trim does not fail and the upgrade counts as not yet done.
                sDBValue = "" & oDatabase.ExecuteQuery(CommandType.ExecuteScalar, sSQLString)

                ' The check ignores case and surrounding spaces: "True", "true" or " TRUE " skip
                ' the upgrade, while "False", an empty value or any other text run it again.
                If UCase(sDBValue.Trim) <> "TRUE" Then
                    ' The copy has no WHERE clause, so it covers every row. It must come before
                    ' the DROP below, because the drop removes the source column.
                    sSQLString = "UPDATE Feeds SET JALNENEX_SourceID = Feed_JALNENEX_ID"
                    oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQLString)
                    ' Failures are detected through ErrorMsg rather than an exception, so each
                    ' query is followed at once by this check; an empty string means success.
                    If oDatabase.ErrorMsg = ("") Then
                        bSuccess = True
                    Else
                        bSuccess = False
                        ' The database's own text comes first, then a blank line, then localized
                        ' strings from GetLangString, so the user sees both the raw error and the
                        ' app's wording.
                        sErrorMsg = oDatabase.ErrorMsg & vbNewLine & vbNewLine & GetLangString(816) & Space(1) & GetLangString(822) & Space(1) & GetLangString(818)
                    End If
                    ' If the copy failed, the old column stays and no flag is written, so the next
                    ' run retries the whole upgrade from the copy.
                    If bSuccess Then
                        ' Once this drop succeeds, the flag must also be saved in this run.
                        ' Otherwise the next run's copy refers to a column that no longer exists
                        ' and reports an error.
                        sSQLString = "ALTER TABLE Feeds DROP COLUMN Feed_JALNENEX_ID"
                        oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQLString)
                        If oDatabase.ErrorMsg = ("") Then
                            bSuccess = True
                        Else
                            bSuccess = False
                            sErrorMsg = oDatabase.ErrorMsg & vbNewLine & vbNewLine & GetLangString(816) & Space(1) & GetLangString(832) & Space(1) & GetLangString(818)
                        End If
                    End If

                    If bSuccess Then
                        ' The whole table is loaded, not just one key, because the same DataTable
                        ' is used both to edit DBDate and to add the flag row.
                        sSQLString = "SELECT * FROM DBInfo"
                        oData = oDatabase.GetDataTableUsingDataReader(sSQLString, "DBInfo")
                        If oData IsNot Nothing Then
                            ' When DBInfo has no rows, DBDate is left alone, but the flag row
                            ' below is still added.
                            If oData.Rows.Count > 0 Then
                                ' Only the first row that matches DBKey "DBDate" is updated; if no
                                ' row matches, the date is not stored.
                                oDBRows = oData.Select("DBKey=" & moGlobalGen.QuotedString("DBDate", False))
                                If oDBRows.Length > 0 Then
                                    ' sUpdateDate is a String, so the Date from Now.Date is turned
                                    ' into text in the current culture's short date format. The
                                    ' stored text therefore depends on the machine's regional
                                    ' settings.
                                    sUpdateDate = Now.Date
                                    oDBRows(0).Item("DBValue") = sUpdateDate
                                    oDBRows = Nothing
                                End If
                            End If
                            ' The flag goes in as a new row with DBValue "True", which is the
                            ' value the check before the upgrade compares against on the next run.
                            oDBRow = oData.NewRow
                            oDBRow.Item("DBKey") = "AlterFeedsTbl"
                            oDBRow.Item("DBValue") = "True"
                            oData.Rows.Add(oDBRow)

                            oDBRow = Nothing
                        End If
                        ' GetChanges returns only the modified DBDate row and the added flag row,
                        ' so only those are written. sSQLString still holds the SELECT that loaded
                        ' DBInfo.
                        oDatabase.Save_To_Database(oData.GetChanges, sSQLString)
                        If oDatabase.ErrorMsg = ("") Then
                            bSuccess = True
                        Else
                            bSuccess = False
                            sErrorMsg = oDatabase.ErrorMsg

                        End If
                    End If
                Else
                    'Table is already altered.
                    bSuccess = True
                End If

                ' The connection is closed here after both the upgrade path and the already-done
                ' path.
                oDatabase.CloseConnection()
            Else
                bSuccess = False
                ' When the connection cannot be opened, the message is the database object's text
                ' alone, without the localized suffix the query steps add.
                sErrorMsg = oDatabase.ErrorMsg
            End If
            oDatabase = Nothing

        Catch ex As Exception
            bSuccess = False
            moException.HandleException(ex)
        Finally
            ' Assigning to the function name in Finally sets the return value on both the normal
            ' and the exception paths.
            AlterFeedsTableMFFeed_JALNENEX_ID = bSuccess
        End Try
    End Function

#End Region

#Region "Update Default Product type in composits"

    ''' <summary>
    ''' Update Default ProductType
    ''' </summary>
    Private Function UpdateDefaultTAGAndProductType(ByRef sErrorMsg As String) As Boolean

        Dim bSuccess As Boolean = False
        Dim oData As DataTable
        Dim oDBRows() As DataRow
        Dim oDBRow As DataRow
        Dim sSQLString As String = ""
        Dim sDBValue As String = ""
        oData = Nothing
        Dim sUpdateDate As String = ""

        Try
            Dim oDatabase As cDatabase = LanriVex.cInit.Database

            'If DBInfo is there in Database it will be opened 
            If oDatabase.OpenConnection = True Then

                ' Guarded by the flag "TAGProductType". The steps insert three default product
                ' types, set every Composite_Feeds row to 'Supplement', then record the flag.
                sSQLString = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("TAGProductType", False)
                sDBValue = "" & oDatabase.ExecuteQuery(CommandType.ExecuteScalar, sSQLString)

                If UCase(sDBValue.Trim) <> "TRUE" Then
                    ' The third ProductTypes column takes a boolean literal. Access accepts
                    ' True/False, while SQL Server is given 1/0, so each insert chooses its text
                    ' by DatabaseType.
                    If oDatabase.DatabaseType = DataSourceType.Access Then
                        ' The INSERT has no column list, so it depends on ProductTypes having
                        ' exactly three columns in this order. Only 'Supplement' gets a true third
                        ' value.
                        sSQLString = "INSERT INTO ProductTypes values('Supplement','Supplement',True)"
                    ElseIf oDatabase.DatabaseType = DataSourceType.SQLServer Then
                        sSQLString = "INSERT INTO ProductTypes values('Supplement','Supplement',1)"

                    End If
                    oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQLString)
                    If oDatabase.ErrorMsg = ("") Then
                        bSuccess = True
                    Else
                        bSuccess = False
                        ' All three inserts use the same localized message, so the text alone does
                        ' not show which insert failed.
                        sErrorMsg = oDatabase.ErrorMsg & vbNewLine & vbNewLine & GetLangString(816) & Space(1) & GetLangString(833)
                    End If
                    ' If a later insert fails, earlier rows stay in place and the flag is not set.
                    ' A rerun therefore starts again from the first insert.
                    If bSuccess Then
                        If oDatabase.DatabaseType = DataSourceType.Access Then
                            sSQLString = "INSERT INTO ProductTypes values('Complete','Complete',False)"
                        ElseIf oDatabase.DatabaseType = DataSourceType.SQLServer Then
                            sSQLString = "INSERT INTO ProductTypes values('Complete','Complete',0)"

                        End If
                        oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQLString)
                        If oDatabase.ErrorMsg = ("") Then
                            bSuccess = True
                        Else
                            bSuccess = False
                            sErrorMsg = oDatabase.ErrorMsg & vbNewLine & vbNewLine & GetLangString(816) & Space(1) & GetLangString(833)
                        End If
                    End If

                    If bSuccess Then
                        If oDatabase.DatabaseType = DataSourceType.Access Then
                            sSQLString = "INSERT INTO ProductTypes values('Mineral','Mineral',False)"
                        ElseIf oDatabase.DatabaseType = DataSourceType.SQLServer Then
                            sSQLString = "INSERT INTO ProductTypes values('Mineral','Mineral',0)"

                        End If
                        oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQLString)
                        If oDatabase.ErrorMsg = ("") Then
                            bSuccess = True
                        Else
                            bSuccess = False
                            sErrorMsg = oDatabase.ErrorMsg & vbNewLine & vbNewLine & GetLangString(816) & Space(1) & GetLangString(833)
                        End If
                    End If
                    If bSuccess Then
                        ' There is no WHERE clause, so every existing composite row gets
                        ' 'Supplement', replacing any value it had. This runs only after all three
                        ' inserts succeed.
                        sSQLString = "UPDATE Composite_Feeds SET Product_Type = 'Supplement'"
                        oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQLString)
                        If oDatabase.ErrorMsg = ("") Then
                            bSuccess = True
                        Else
                            bSuccess = False
                            sErrorMsg = oDatabase.ErrorMsg & vbNewLine & vbNewLine & GetLangString(816) & Space(1) & GetLangString(834) & Space(1) & GetLangString(821)
                        End If
                    End If

                    If bSuccess Then
                        sSQLString = "SELECT * FROM DBInfo"
                        ' This is the same DBInfo save pattern used by the other upgrades, reached
                        ' only when the inserts and the update all succeeded.
                        oData = oDatabase.GetDataTableUsingDataReader(sSQLString, "DBInfo")
                        If oData IsNot Nothing Then
                            If oData.Rows.Count > 0 Then
                                oDBRows = oData.Select("DBKey=" & moGlobalGen.QuotedString("DBDate", False))
                                If oDBRows.Length > 0 Then
                                    sUpdateDate = Now.Date
                                    oDBRows(0).Item("DBValue") = sUpdateDate
                                    oDBRows = Nothing
                                End If
                            End If
                            oDBRow = oData.NewRow
                            ' This key must match the one read before the upgrade exactly, or the
                            ' next run will not see the upgrade as done.
                            oDBRow.Item("DBKey") = "TAGProductType"
                            oDBRow.Item("DBValue") = "True"
                            oData.Rows.Add(oDBRow)

                            oDBRow = Nothing
                        End If
                        ' As elsewhere, only the DBDate edit and the new flag row are sent,
                        ' because GetChanges leaves out unchanged rows.
                        oDatabase.Save_To_Database(oData.GetChanges, sSQLString)
                        If oDatabase.ErrorMsg = ("") Then
                            bSuccess = True
                        Else
                            bSuccess = False
                            sErrorMsg = oDatabase.ErrorMsg

                        End If
                    End If
                Else
                    'Product types are already updated.
                    bSuccess = True
                End If
                oDatabase.CloseConnection()

            Else
                bSuccess = False
                sErrorMsg = oDatabase.ErrorMsg
            End If


            oDatabase = Nothing

        Catch ex As Exception
            bSuccess = False
            moException.HandleException(ex)
        Finally
            ' Returns False after any failure, including an exception that HandleException dealt
            ' with; in that case sErrorMsg is not set.
            UpdateDefaultTAGAndProductType = bSuccess
        End Try
    End Function

#End Region

#Region "Update Default Product type in Feeds"

    ''' <summary>
    ''' Update Default ProductType
    ''' </summary>
    Private Function UpdateDefaultProductTypeInFeeds(ByRef sErrorMsg As String) As Boolean

        Dim bSuccess As Boolean = False
        Dim oData As DataTable
        Dim oDBRows() As DataRow
        Dim oDBRow As DataRow
        Dim sSQLString As String = ""
        Dim sDBValue As String = ""
        oData = Nothing
        Dim sUpdateDate As String = ""

        Try
            Dim oDatabase As cDatabase = LanriVex.cInit.Database

            'If DBInfo is there in Database it will be opened 
            If oDatabase.OpenConnection = True Then

                ' This flag is separate from "TAGProductType", so the Feeds default and the
                ' Composite_Feeds default are tracked and rerun on their own.
                sSQLString = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("ProductTypeFeed", False)
                sDBValue = "" & oDatabase.ExecuteQuery(CommandType.ExecuteScalar, sSQLString)

                If UCase(sDBValue.Trim) <> "TRUE" Then

                    ' Every Feeds row is set to 'Supplement' with no WHERE clause. Unlike the
                    ' composite upgrade, this function inserts no ProductTypes rows itself.
                    sSQLString = "UPDATE Feeds SET Product_Type = 'Supplement'"
                    oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQLString)
                    If oDatabase.ErrorMsg = ("") Then
                        bSuccess = True
                    Else
                        bSuccess = False
                        ' This is the only SQL step here, so this message covers the whole data
                        ' change.
                        sErrorMsg = oDatabase.ErrorMsg & vbNewLine & vbNewLine & GetLangString(816) & Space(1) & GetLangString(834) & Space(1) & GetLangString(818)
                    End If

                    If bSuccess Then
                        sSQLString = "SELECT * FROM DBInfo"
                        ' The flag is recorded only after the Feeds update succeeded; a failed
                        ' update leaves the upgrade to run again next time.
                        oData = oDatabase.GetDataTableUsingDataReader(sSQLString, "DBInfo")
                        If oData IsNot Nothing Then
                            If oData.Rows.Count > 0 Then
                                oDBRows = oData.Select("DBKey=" & moGlobalGen.QuotedString("DBDate", False))
                                If oDBRows.Length > 0 Then
                                    sUpdateDate = Now.Date
                                    oDBRows(0).Item("DBValue") = sUpdateDate
                                    oDBRows = Nothing
                                End If
                            End If
                            oDBRow = oData.NewRow
                            ' Key "ProductTypeFeed" must match the key read at the start of this
                            ' function for the skip to work.
                            oDBRow.Item("DBKey") = "ProductTypeFeed"
                            oDBRow.Item("DBValue") = "True"
                            oData.Rows.Add(oDBRow)

                            oDBRow = Nothing
                        End If
                        ' Only the changed DBDate row and the added flag row are written back.
                        oDatabase.Save_To_Database(oData.GetChanges, sSQLString)
                        If oDatabase.ErrorMsg = ("") Then
                            bSuccess = True
                        Else
                            bSuccess = False
                            sErrorMsg = oDatabase.ErrorMsg

                        End If
                    End If
                Else
                    'Product types are already updated.
                    bSuccess = True
                End If
                oDatabase.CloseConnection()

            Else
                bSuccess = False
                ' When opening fails, the caller gets only the database object's error text.
                sErrorMsg = oDatabase.ErrorMsg
            End If


            oDatabase = Nothing

        Catch ex As Exception
            bSuccess = False
            moException.HandleException(ex)
        Finally
            UpdateDefaultProductTypeInFeeds = bSuccess
        End Try
    End Function

#End Region

#Region "Alter Composite_Feeds_Data table for Feeds_Composites synching"

    ''' <summary>
    ''' Altering Composite_Feeds_Data table for Feeds_Composites syncing of feeds
    ''' </summary>
    Private Function AlterCompositeFeedsDataTableMFFeed_JALNENEX_ID(ByRef sErrorMsg As String) As Boolean

        ' Follows the same copy-then-drop pattern as the Feeds step, but for Composite_Feeds_Data
        ' and under its own flag key "Feed_JALNENEX_ID". Each step needs a distinct key, or
        ' marking one step done would also skip another.
        Dim bSuccess As Boolean = False
        Dim oData As DataTable
        Dim oDBRows() As DataRow
        Dim oDBRow As DataRow
        Dim sSQLString As String = ""
        Dim sDBValue As String = ""
        oData = Nothing
        Dim sUpdateDate As String = ""

        Try
            Dim oDatabase As cDatabase = LanriVex.cInit.Database

            'If DBInfo is there in Database it will be opened 
            If oDatabase.OpenConnection = True Then

                'Alter compositeFeeds table
                sSQLString = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("Feed_JALNENEX_ID", False)
                sDBValue = "" & oDatabase.ExecuteQuery(CommandType.ExecuteScalar, sSQLString)

                If UCase(sDBValue.Trim) <> "TRUE" Then
                    ' Like the Feeds version, this copies every row before the old column is
                    ' dropped, so JALNENEX_SourceID must already exist in Composite_Feeds_Data.
                    sSQLString = "UPDATE Composite_Feeds_Data SET JALNENEX_SourceID = Feed_JALNENEX_ID"
                    oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQLString)
                    If oDatabase.ErrorMsg = ("") Then
                        bSuccess = True
                    Else
                        bSuccess = False
                        ' This message shares its first parts with the Feeds version but ends with
                        ' a different localized string.
                        sErrorMsg = oDatabase.ErrorMsg & vbNewLine & vbNewLine & GetLangString(816) & Space(1) & GetLangString(822) & Space(1) & GetLangString(828)
                    End If
                    If bSuccess Then
                        sSQLString = "ALTER TABLE Composite_Feeds_Data DROP COLUMN Feed_JALNENEX_ID"
                        oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQLString)
                        If oDatabase.ErrorMsg = ("") Then
                            bSuccess = True
                        Else
                            bSuccess = False
                            ' This message is used only when the drop fails after a successful
                            ' copy. In that case the data is already in JALNENEX_SourceID and the
                            ' flag is still unset.
                            sErrorMsg = oDatabase.ErrorMsg & vbNewLine & vbNewLine & GetLangString(816) & Space(1) & GetLangString(832) & Space(1) & GetLangString(828)
                        End If
                    End If

                    If bSuccess Then
                        sSQLString = "SELECT * FROM DBInfo"
                        ' DBInfo is loaded only after both the copy and the drop succeeded, so the
                        ' flag marks the whole upgrade as done.
                        oData = oDatabase.GetDataTableUsingDataReader(sSQLString, "DBInfo")
                        If oData IsNot Nothing Then
                            If oData.Rows.Count > 0 Then
                                oDBRows = oData.Select("DBKey=" & moGlobalGen.QuotedString("DBDate", False))
                                If oDBRows.Length > 0 Then
                                    sUpdateDate = Now.Date
                                    oDBRows(0).Item("DBValue") = sUpdateDate
                                    oDBRows = Nothing
                                End If
                            End If
                            oDBRow = oData.NewRow
                            ' The flag key has the same text as the dropped column's name, but it
                            ' is only a DBInfo key value; nothing here looks at the column through
                            ' it.
                            oDBRow.Item("DBKey") = "Feed_JALNENEX_ID"
                            oDBRow.Item("DBValue") = "True"
                            oData.Rows.Add(oDBRow)

                            oDBRow = Nothing
                        End If
                        ' Saving the flag after the drop is what keeps the next run from repeating
                        ' a copy whose source column no longer exists.
                        oDatabase.Save_To_Database(oData.GetChanges, sSQLString)
                        If oDatabase.ErrorMsg = ("") Then
                            bSuccess = True
                        Else
                            bSuccess = False
                            sErrorMsg = oDatabase.ErrorMsg

                        End If
                    End If
                Else
                    'Table is already altered.
                    bSuccess = True
                End If

                oDatabase.CloseConnection()
            Else
                bSuccess = False
                sErrorMsg = oDatabase.ErrorMsg
            End If
            oDatabase = Nothing

        Catch ex As Exception
            bSuccess = False
            moException.HandleException(ex)
        Finally
            ' A True result means the upgrade was done in this call or an earlier one; the caller
            ' cannot tell which.
            AlterCompositeFeedsDataTableMFFeed_JALNENEX_ID = bSuccess
        End Try
    End Function

#End Region

#Region "Alter Feeds table for Display_Nutrient_Specs"

    ''' <summary>
    ''' Altering table Feeds for Display_Nutrient_Specs to Display_Formula
    ''' </summary>
    Private Function AlterFeedsTableMFDisplay_Nutrient_Specs(ByRef sErrorMsg As String) As Boolean

        Dim bSuccess As Boolean = False
        Dim oData As DataTable
        Dim oDBRows() As DataRow
        Dim oDBRow As DataRow
        Dim sSQLString As String = ""
        Dim sDBValue As String = ""
        oData = Nothing
        Dim sUpdateDate As String = ""

        Try
            Dim oDatabase As cDatabase = LanriVex.cInit.Database

            'If DBInfo is there in Database it will be opened 
            If oDatabase.OpenConnection = True Then

                'Alter Feeds table
                sSQLString = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("Display_Formula", False)
                sDBValue = "" & oDatabase.ExecuteQuery(CommandType.ExecuteScalar, sSQLString)

                If UCase(sDBValue.Trim) <> "TRUE" Then
                    ' Display_Formula must already exist in Feeds. The copy covers every row and
                    ' has to come before the drop, which removes its source.
                    sSQLString = "UPDATE Feeds SET Display_Formula = Display_Nutrient_Specs"
                    oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQLString)
                    If oDatabase.ErrorMsg = ("") Then
                        bSuccess = True
                    Else
                        bSuccess = False
                        ' The database error comes first, followed by localized text from
                        ' GetLangString.
                        sErrorMsg = oDatabase.ErrorMsg & vbNewLine & vbNewLine & GetLangString(816) & Space(1) & GetLangString(819) & Space(1) & GetLangString(818)
                    End If
                    If bSuccess Then
                        ' If this drop fails after a successful copy, the data is already in
                        ' Display_Formula and the flag is unset, so a rerun copies it again from
                        ' the still-present column.
                        sSQLString = "ALTER TABLE Feeds DROP COLUMN Display_Nutrient_Specs"
                        oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQLString)
                        If oDatabase.ErrorMsg = ("") Then
                            bSuccess = True
                        Else
                            bSuccess = False
                            ' This message is shown only when the copy succeeded but the drop
                            ' failed.
                            sErrorMsg = oDatabase.ErrorMsg & vbNewLine & vbNewLine & GetLangString(816) & Space(1) & GetLangString(817) & Space(1) & GetLangString(818)
                        End If
                    End If

                    If bSuccess Then
                        sSQLString = "SELECT * FROM DBInfo"
                        ' The DBInfo update runs only when both the copy and the drop succeeded.
                        oData = oDatabase.GetDataTableUsingDataReader(sSQLString, "DBInfo")
                        If oData IsNot Nothing Then
                            If oData.Rows.Count > 0 Then
                                oDBRows = oData.Select("DBKey=" & moGlobalGen.QuotedString("DBDate", False))
                                If oDBRows.Length > 0 Then
                                    sUpdateDate = Now.Date
                                    oDBRows(0).Item("DBValue") = sUpdateDate
                                    oDBRows = Nothing
                                End If
                            End If
                            oDBRow = oData.NewRow
                            ' The value "True" written here is what the check at the start of this
                            ' function compares against to skip the upgrade later.
                            oDBRow.Item("DBKey") = "Display_Formula"
                            oDBRow.Item("DBValue") = "True"
                            oData.Rows.Add(oDBRow)

                            oDBRow = Nothing
                        End If
                        ' Only the DBDate change and the new flag row are saved, in one call.
                        oDatabase.Save_To_Database(oData.GetChanges, sSQLString)
                        If oDatabase.ErrorMsg = ("") Then
                            bSuccess = True
                        Else
                            bSuccess = False
                            sErrorMsg = oDatabase.ErrorMsg

                        End If
                    End If
                Else
                    'Table is already altered.
                    bSuccess = True
                End If

                oDatabase.CloseConnection()
            Else
                bSuccess = False
                sErrorMsg = oDatabase.ErrorMsg
            End If
            oDatabase = Nothing

        Catch ex As Exception
            bSuccess = False
            moException.HandleException(ex)
        Finally
            ' The Finally sets the return value on every path, including after an exception.
            AlterFeedsTableMFDisplay_Nutrient_Specs = bSuccess
        End Try
    End Function

#End Region

#End Region

#End Region

End Module
