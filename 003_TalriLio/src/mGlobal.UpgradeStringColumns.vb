' Runs one-time database upgrade steps, each guarded by a key in the DBInfo table: when the key's
' value is not TRUE, the step changes the data or schema, then updates the DBDate row and appends
' the key with value True so later runs skip it. Every step gets its database from cInit.Database
' and reports failure by returning False, with text in the ByRef sErrorMsg, closing its
' connections before it returns. The two nullability steps apply only to SQL Server. They open a
' second ADODB connection so ADOX can walk the catalog's tables and columns. The feed steps run
' plain SQL through cDatabase.
Imports PriroZo
Imports PriroZo.mCommonGlobals
Imports LanriVex

Partial Public Module mGlobal


#Region "        Declarations"

#End Region

#Region " Update Allow Nulls On"
    ''' <summary>
    ''' We need to look at all the Columns in the database Tables, then we need to update the Allow nulls columns on 
    ''' all columns that are of string type
    ''' for example varchar, nvarchar and nchar columns will have the allow nulls set
    ''' </summary>
    Private Function UpdateStringColumnsAllowNullSQL(ByRef sErrorMsg As String) As Boolean
        ' Assigned only in the SQL Server branch below; it becomes the OLE DB connection string
        ' for the ADODB connection that ADOX reads the schema through.
        Dim sConnection As String
        Dim bReturnValue As Boolean = False
        Dim oData As DataTable = Nothing
        Dim oRows() As DataRow
        Dim oRow As DataRow
        Dim sSQL As String = ""
        Dim sDate As String = ""
        ' oAccess and oCatalog are separate from the cDatabase connection: ADOX needs an ADODB
        ' connection to list tables and columns, and the ALTER statements are executed on that
        ' same connection.
        Dim oAccess As New ADODB.Connection
        Dim oCatalog As New ADOX.Catalog
        Dim oTable As ADOX.Table
        Dim oColumn As ADOX.Column
        Dim sTables As New List(Of String)
        Dim sSQLs As New List(Of String)
        Dim sColumnType As String = ""

        Try
            Dim oDatabase As cDatabase = cInit.Database
            ' When the open fails, control goes to the final Else, which returns False with the
            ' database's own error text.
            If oDatabase.OpenConnection Then
                ' Any other data source type skips the whole step and still returns True, so
                ' callers see it as done; no marker is written in that case.
                If oDatabase.DatabaseType = DataSourceType.SQLSERVER Then
                    ' Reads the AllowNulls marker. Prefixing the scalar with an empty string turns
                    ' a missing row into an empty string, so an absent marker counts as not done.
                    ' The check trims and upper-cases, so " true " also counts as done.
                    sSQL = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("AllowNulls", False)
                    Dim sAllowNulls As String = "" & oDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteScalar, sSQL)
                    If UCase(sAllowNulls.Trim) <> "TRUE" Then
                        If oDatabase.DatabaseType = DataSourceType.SQLSERVER Then
                            ' Builds the OLE DB string from the cDatabase settings. The SQLExpress
                            ' and regular branches add the same server and catalog parts, and
                            ' TrustedConnection picks Windows authentication (SSPI) instead of the
                            ' stored login and password.
                            sConnection = "Provider=SQLOLEDB.1;"
                            If Not oDatabase.SQLExpress Then
                                sConnection &= "Data Source=" & oDatabase.DatabaseServer & ";"
                                sConnection &= "Initial Catalog=" & oDatabase.DatabaseName & ";"
                                If Not oDatabase.TrustedConnection Then
                                    sConnection &= "User ID=" & oDatabase.SQLLoginId & ";"
                                    sConnection &= "Password=" & oDatabase.SQLPassword & ";"
                                Else
                                    sConnection &= "Integrated Security=SSPI;"
                                End If
                            Else
                                sConnection &= "Data Source=" & oDatabase.DatabaseServer & ";"
                                sConnection &= "Initial Catalog=" & oDatabase.DatabaseName & ";"
                                If Not oDatabase.TrustedConnection Then
                                    sConnection &= "User ID=" & oDatabase.SQLLoginId & ";"
                                    sConnection &= "password=" & oDatabase.SQLPassword & ";"
                                Else
                                    sConnection &= "Integrated Security=SSPI;"
                                End If
                            End If
                        End If
                        oAccess.ConnectionString = sConnection
                        Try
                            ' If this open fails, the error text goes to sErrorMsg, the cDatabase
                            ' connection is closed and the method returns False without writing
                            ' the marker, so the step runs again on the next call.
                            oAccess.Open(sConnection)
                        Catch ex As Exception
                            moException.HandleException(ex)
                            sErrorMsg = ex.Message
                            oDatabase.CloseConnection()
                            Return False
                        End Try
                        oCatalog.ActiveConnection = oAccess
                        ' Walks every entry in the catalog's Tables collection except DBInfo, so
                        ' the marker table keeps its own column definitions.
                        For Each oTable In oCatalog.Tables
                            If Not oTable.Name.ToUpper.Equals("DBINFO") Then
                                For Each oColumn In oTable.Columns
                                    ' Each column has its own Try: a statement the server rejects
                                    ' is logged through moException and the loop moves on. One bad
                                    ' column does not stop the rest, and the step still counts as
                                    ' successful.
                                    Try
                                        ' Maps the ADOX type to SQL Server type text that keeps
                                        ' the defined length. adVarChar is mapped to nvarchar, so
                                        ' the ALTER also re-declares a varchar column as Unicode.
                                        ' Example: an adVarChar column with DefinedSize 50 gives
                                        ' nvarchar(50).
                                        Select Case oColumn.Type
                                            Case ADOX.DataTypeEnum.adVarChar
                                                sColumnType = "nvarchar(" & oColumn.DefinedSize & ")"
                                            Case ADOX.DataTypeEnum.adWChar
                                                sColumnType = "nchar(" & oColumn.DefinedSize & ")"
                                            Case ADOX.DataTypeEnum.adVarWChar
                                                sColumnType = "nvarchar(" & oColumn.DefinedSize & ")"
                                        End Select
                                        ' Only the three string types reach the ALTER; for other
                                        ' types sColumnType may still hold the previous column's
                                        ' text, but it is not used.
                                        If oColumn.Type = ADOX.DataTypeEnum.adVarChar Or _
                                           oColumn.Type = ADOX.DataTypeEnum.adWChar Or _
                                           oColumn.Type = ADOX.DataTypeEnum.adVarWChar Then
                                            ' Example: table Items, column Name, nvarchar(50)
                                            ' gives ALTER TABLE [Items] ALTER COLUMN [Name]
                                            ' nvarchar(50) NULL. The brackets let names with
                                            ' spaces or reserved words still parse.
                                            sSQL = "ALTER TABLE [" & oTable.Name & "] ALTER COLUMN [" & oColumn.Name & "] " & sColumnType & " NULL"
                                            oAccess.Execute(sSQL)

                                        End If

                                    Catch ex As Exception
                                        moException.HandleException(ex)
                                    End Try
                                Next
                            End If
                        Next
                        ' The schema connection is closed before the marker is written; the DBInfo
                        ' save goes through cDatabase instead.
                        oAccess.Close()
                        oCatalog = Nothing
                        oAccess = Nothing
                        'Now we need to mark this update as completed so we do not do it again
                        bReturnValue = True
                        ' A second cDatabase reference is taken from cInit for the marker write;
                        ' it and oDatabase are both closed afterwards.
                        Dim oNewDatabase As cDatabase = cInit.Database
                        If bReturnValue = True Then
                            sSQL = "SELECT * FROM DBInfo"
                            ' Loads all of DBInfo into a DataTable, so that edits made in memory
                            ' can be sent back through Save_To_Database.
                            oData = oNewDatabase.GetDataTableUsingDataReader(sSQL, "DBInfo")
                            If Not oData Is Nothing Then
                                If oData.Rows.Count > 0 Then
                                    ' When DBInfo has a DBDate row, its value becomes today's
                                    ' date. VB's implicit Date-to-String conversion turns it into
                                    ' text, so its form follows the current culture.
                                    oRows = oData.Select("DBKey=" & moGlobalGen.QuotedString("DBDate", False))
                                    If oRows.Length > 0 Then
                                        sDate = Now.Date
                                        oRows(0).Item("DBValue") = sDate
                                        oRows = Nothing
                                    End If
                                End If
                                ' The marker is appended as a new row; an existing AllowNulls row
                                ' holding some other value is left unchanged beside it.
                                oRow = oData.NewRow
                                oRow.Item("DBKey") = "AllowNulls"
                                oRow.Item("DBValue") = "True"
                                oData.Rows.Add(oRow)
                                oRow = Nothing
                            End If
                            ' GetChanges passes only the edited DBDate row and the added marker
                            ' row. Success is judged by cDatabase.ErrorMsg being empty, not by a
                            ' return value.
                            oNewDatabase.Save_To_Database(oData.GetChanges, sSQL)
                            If oNewDatabase.ErrorMsg = "" Then
                                bReturnValue = True
                            Else
                                bReturnValue = False
                                sErrorMsg = oNewDatabase.ErrorMsg
                            End If
                        End If
                        oNewDatabase.CloseConnection()
                        ' Both cDatabase references are closed here, whether or not the save
                        ' reported an error.
                        oDatabase.CloseConnection()
                        oNewDatabase = Nothing
                    Else
                        ' Marker already TRUE: nothing to change, so the step reports success.
                        bReturnValue = True
                        oDatabase.CloseConnection()
                    End If
                Else
                    bReturnValue = True
                    oDatabase.CloseConnection()
                End If
            Else
                bReturnValue = False
                sErrorMsg = cInit.Database.ErrorMsg
            End If
        Catch ex As Exception
            ' Any unexpected exception is logged and the method returns False; sErrorMsg is left
            ' as it was on this path.
            bReturnValue = False
            moException.HandleException(ex)
        Finally
            ' Setting the function name in Finally supplies the result for every path that does
            ' not use Return.
            UpdateStringColumnsAllowNullSQL = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' Reverse of the AllowNull step: for each nullable string column in real tables, it replaces
    ''' NULLs with empty strings and then declares the column NOT NULL, guarded by the NoNullColumns
    ''' marker. The two steps keep separate markers, so each can run once, and the columns end in
    ''' whichever state the later one sets.
    ''' </summary>
    Private Function UpdateStringColumnsDisAllowNullSQL(ByRef sErrorMsg As String) As Boolean
        Dim sConnection As String
        Dim bReturnValue As Boolean = False
        Dim oData As DataTable = Nothing
        Dim oRows() As DataRow
        Dim oRow As DataRow
        Dim sSQL As String = ""
        Dim sDate As String = ""
        Dim oAccess As New ADODB.Connection
        Dim oCatalog As New ADOX.Catalog
        Dim oTable As ADOX.Table
        Dim oColumn As ADOX.Column
        Dim sTables As New List(Of String)
        Dim sSQLs As New List(Of String)
        Dim sColumnType As String = ""

        Try
            Dim oDatabase As cDatabase = cInit.Database
            If oDatabase.OpenConnection Then
                If oDatabase.DatabaseType = DataSourceType.SQLSERVER Then
                    ' Same marker test as the AllowNull step but on the NoNullColumns key; an
                    ' absent or non-TRUE value means the step runs.
                    sSQL = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("NoNullColumns", False)
                    Dim sAllowNulls As String = "" & oDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteScalar, sSQL)
                    If UCase(sAllowNulls.Trim) <> "TRUE" Then
                        If oDatabase.DatabaseType = DataSourceType.SQLSERVER Then
                            ' The connection string is built exactly as in
                            ' UpdateStringColumnsAllowNullSQL.
                            sConnection = "Provider=SQLOLEDB.1;"
                            If Not oDatabase.SQLExpress Then
                                sConnection &= "Data Source=" & oDatabase.DatabaseServer & ";"
                                sConnection &= "Initial Catalog=" & oDatabase.DatabaseName & ";"
                                If Not oDatabase.TrustedConnection Then
                                    sConnection &= "User ID=" & oDatabase.SQLLoginId & ";"
                                    sConnection &= "Password=" & oDatabase.SQLPassword & ";"
                                Else
                                    sConnection &= "Integrated Security=SSPI;"
                                End If
                            Else
                                sConnection &= "Data Source=" & oDatabase.DatabaseServer & ";"
                                sConnection &= "Initial Catalog=" & oDatabase.DatabaseName & ";"
                                If Not oDatabase.TrustedConnection Then
                                    sConnection &= "User ID=" & oDatabase.SQLLoginId & ";"
                                    sConnection &= "password=" & oDatabase.SQLPassword & ";"
                                Else
                                    sConnection &= "Integrated Security=SSPI;"
                                End If
                            End If
                        End If
                        oAccess.ConnectionString = sConnection
                        Try
                            ' On failure the method returns False with the open error and writes
                            ' no marker, as in the AllowNull step.
                            oAccess.Open(sConnection)
                        Catch ex As Exception
                            moException.HandleException(ex)
                            sErrorMsg = ex.Message
                            oDatabase.CloseConnection()
                            Return False
                        End Try
                        oCatalog.ActiveConnection = oAccess
                        For Each oTable In oCatalog.Tables
                            ' ADOX gives each catalog entry a Type text such as TABLE or VIEW;
                            ' keeping only TABLE leaves views and system tables out of the
                            ' statements below.
                            If oTable.Type.ToUpper.Equals("TABLE") Then                             'We only update tables
                                If Not oTable.Name.ToUpper.Equals("DBINFO") Then                    'Exclude DBInfo Table
                                    For Each oColumn In oTable.Columns
                                        ' No transaction wraps a column's two statements: if the
                                        ' UPDATE succeeds but the ALTER fails, the blanked values
                                        ' stay. The error is logged and the next column is tried.
                                        Try
                                            Select Case oColumn.Type
                                                Case ADOX.DataTypeEnum.adVarChar
                                                    ' Same type mapping as the AllowNull step, so
                                                    ' varchar columns also become nvarchar here.
                                                    sColumnType = "nvarchar(" & oColumn.DefinedSize & ")"
                                                Case ADOX.DataTypeEnum.adWChar
                                                    sColumnType = "nchar(" & oColumn.DefinedSize & ")"
                                                Case ADOX.DataTypeEnum.adVarWChar
                                                    sColumnType = "nvarchar(" & oColumn.DefinedSize & ")"
                                            End Select
                                            If oColumn.Type = ADOX.DataTypeEnum.adVarChar Or _
                                               oColumn.Type = ADOX.DataTypeEnum.adWChar Or _
                                               oColumn.Type = ADOX.DataTypeEnum.adVarWChar Then        'IsString Column...
                                                ' Only columns whose Attributes include adColNullable
                                                ' are changed; any further attribute flag does not
                                                ' matter.
                                                If (oColumn.Attributes And ADOX.ColumnAttributesEnum.adColNullable) = ADOX.ColumnAttributesEnum.adColNullable Then 'IsNullable, so update Records to blank and remove Null attribute
                                                    ' The blanking must come first, because SQL Server
                                                    ' refuses to make a column NOT NULL while any row
                                                    ' still holds NULL in it. Example: a nullable
                                                    ' nvarchar(20) column with two NULL rows has both
                                                    ' set to '' and is then altered to nvarchar(20) NOT
                                                    ' NULL.
                                                    sSQL = "UPDATE [" & oTable.Name & "] SET [" & oColumn.Name & "] = '' WHERE [" & oColumn.Name & "] IS NULL"
                                                    oAccess.Execute(sSQL)
                                                    sSQL = "ALTER TABLE [" & oTable.Name & "] ALTER COLUMN [" & oColumn.Name & "] " & sColumnType & " NOT NULL"
                                                    oAccess.Execute(sSQL)
                                                End If
                                            End If

                                        Catch ex As Exception
                                            moException.HandleException(ex)
                                        End Try
                                    Next
                                End If
                            End If
                        Next
                        oAccess.Close()
                        oCatalog = Nothing
                        oAccess = Nothing
                        'Now we need to mark this update as completed so we do not do it again
                        bReturnValue = True
                        Dim oNewDatabase As cDatabase = cInit.Database
                        If bReturnValue = True Then
                            sSQL = "SELECT * FROM DBInfo"
                            oData = oNewDatabase.GetDataTableUsingDataReader(sSQL, "DBInfo")
                            If Not oData Is Nothing Then
                                If oData.Rows.Count > 0 Then
                                    oRows = oData.Select("DBKey=" & moGlobalGen.QuotedString("DBDate", False))
                                    If oRows.Length > 0 Then
                                        sDate = Now.Date
                                        oRows(0).Item("DBValue") = sDate
                                        oRows = Nothing
                                    End If
                                End If
                                oRow = oData.NewRow
                                ' Appended the same way as the AllowNulls marker, under its own
                                ' key.
                                oRow.Item("DBKey") = "NoNullColumns"
                                oRow.Item("DBValue") = "True"
                                oData.Rows.Add(oRow)
                                oRow = Nothing
                            End If
                            oNewDatabase.Save_To_Database(oData.GetChanges, sSQL)
                            If oNewDatabase.ErrorMsg = "" Then
                                bReturnValue = True
                            Else
                                bReturnValue = False
                                sErrorMsg = oNewDatabase.ErrorMsg
                            End If
                        End If
                        oNewDatabase.CloseConnection()
                        oDatabase.CloseConnection()
                        oNewDatabase = Nothing
                    Else
                        bReturnValue = True
                        oDatabase.CloseConnection()
                    End If
                Else
                    ' Non-SQL Server sources report success without changing anything or writing
                    ' the marker.
                    bReturnValue = True
                    oDatabase.CloseConnection()
                End If
            Else
                bReturnValue = False
                sErrorMsg = cInit.Database.ErrorMsg
            End If
        Catch ex As Exception
            bReturnValue = False
            moException.HandleException(ex)
        Finally
            UpdateStringColumnsDisAllowNullSQL = bReturnValue
        End Try
    End Function
#End Region

#Region " Update Biotin & Choline"
    ''' <summary>
    ''' One-time scaling of the Biotin and Choline values in Feeds_Data_2 by 10000. It is guarded by
    ''' the "Biotin Updated" and "Cholin Updated" markers, and all its writes sit between BeginTrans
    ''' and CommitTrans or RollbackTrans.
    ''' </summary>
    Private Function UpdateMasterFeedbank_Biotin_Choline_Values(ByRef sErrorMsg As String) As Boolean
        Dim bReturnValue As Boolean = False
        Dim oData As DataTable = Nothing
        Dim oRows() As DataRow
        Dim oRow As DataRow
        Dim sSQL As String = ""
        Dim sBiotin As String = ""
        Dim sCholin As String = ""
        Dim sDate As String = ""

        Try
            Dim oDatabase As cDatabase = cInit.Database
            If oDatabase.OpenConnection Then
                sSQL = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("Biotin Updated", False)
                sBiotin = "" & oDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteScalar, sSQL)
                sSQL = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("Cholin Updated", False)
                sCholin = "" & oDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteScalar, sSQL)
                ' The scaling runs only when neither marker is TRUE; if either one is already
                ' TRUE, the step counts as done and returns True.
                If UCase(sBiotin.Trim) <> "TRUE" And UCase(sCholin.Trim) <> "TRUE" Then
                    ' Both scalings and the markers are kept or dropped together, so a failed step
                    ' leaves no value scaled.
                    oDatabase.BeginTrans()
                    ' The Biotin<10000 filter leaves values already at or above 10000 untouched.
                    ' Example: 0.25 becomes 2500, while 25000 stays 25000. Rows with NULL Biotin
                    ' are skipped too, since the comparison is not true for NULL.
                    sSQL = "UPDATE Feeds_Data_2 SET Biotin = Biotin * 10000 WHERE Biotin<10000"
                    oDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                    ' cDatabase signals failure through ErrorMsg rather than an exception; the
                    ' message gets a localized line from GetLangString appended for the user.
                    If oDatabase.ErrorMsg = "" Then
                        bReturnValue = True
                    Else
                        bReturnValue = False
                        sErrorMsg = oDatabase.ErrorMsg
                        sErrorMsg &= vbNewLine & vbNewLine & GetLangString(731)
                    End If
                    If bReturnValue Then
                        ' Runs only after Biotin succeeded.
                        sSQL = "UPDATE Feeds_Data_2 SET Choline = Choline * 10000 WHERE Choline<10000"
                        oDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                        If oDatabase.ErrorMsg = "" Then
                            bReturnValue = True
                        Else
                            bReturnValue = False
                            sErrorMsg = oDatabase.ErrorMsg
                            sErrorMsg &= vbNewLine & vbNewLine & GetLangString(732)
                        End If
                    End If
                    If bReturnValue Then

                        ' Marker rows are written only when both scalings reported no error.
                        sSQL = "SELECT * FROM DBInfo"
                        oData = oDatabase.GetDataTableUsingDataReader(sSQL, "DBInfo")
                        If Not oData Is Nothing Then
                            If oData.Rows.Count > 0 Then
                                oRows = oData.Select("DBKey=" & moGlobalGen.QuotedString("DBDate", False))
                                If oRows.Length > 0 Then
                                    sDate = Now.Date
                                    oRows(0).Item("DBValue") = sDate
                                    oRows = Nothing
                                End If
                            End If
                            ' Two separate marker rows are appended, one per nutrient, both with
                            ' value True.
                            oRow = oData.NewRow
                            oRow.Item("DBKey") = "Biotin Updated"
                            oRow.Item("DBValue") = "True"
                            oData.Rows.Add(oRow)
                            oRow = Nothing
                            oRow = oData.NewRow
                            oRow.Item("DBKey") = "Cholin Updated"
                            oRow.Item("DBValue") = "True"
                            oData.Rows.Add(oRow)
                            oRow = Nothing
                        End If
                        oDatabase.Save_To_Database(oData.GetChanges, sSQL)
                        If oDatabase.ErrorMsg = "" Then
                            bReturnValue = True
                        Else
                            bReturnValue = False
                            sErrorMsg = oDatabase.ErrorMsg
                        End If
                    End If
                    If bReturnValue Then
                        ' The final result comes from CommitTrans, so a failed commit still
                        ' returns False. Any earlier failure rolls back and keeps the earlier
                        ' False and message.
                        bReturnValue = oDatabase.CommitTrans()
                    Else
                        oDatabase.RollbackTrans()
                    End If
                    oDatabase.CloseConnection()
                Else
                    bReturnValue = True
                    oDatabase.CloseConnection()
                End If
            Else
                bReturnValue = False
                sErrorMsg = oDatabase.ErrorMsg
            End If
            oDatabase = Nothing
        Catch ex As Exception
            bReturnValue = False
            moException.HandleException(ex)
        Finally
            UpdateMasterFeedbank_Biotin_Choline_Values = bReturnValue
        End Try
    End Function
#End Region

#Region " Update Active Mineral Defaults"
    ''' <summary>
    ''' One-time step, guarded by the DefaultPurchased marker, that sets IsPurchased to -1 on every
    ''' row of Feeds and then of Composite_Feeds_Data.
    ''' </summary>
    Private Function UpdateDefaultValuesToPurchasedFlag(ByRef sErrorMsg As String) As Boolean
        Dim bReturnValue As Boolean = False
        Dim oData As DataTable = Nothing
        Dim oRows() As DataRow
        Dim oRow As DataRow
        Dim sSQL As String = ""
        Dim sDefaultPurchased As String = ""
        Dim sDate As String = ""

        Try
            Dim oDatabase As cDatabase = cInit.Database
            If oDatabase.OpenConnection Then
                sSQL = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("DefaultPurchased", False)
                sDefaultPurchased = "" & oDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteScalar, sSQL)
                ' An absent or non-TRUE marker means the step runs; a TRUE marker returns success
                ' without changes.
                If UCase(sDefaultPurchased.Trim) <> "TRUE" Then
                    'First we will update the Feeds to have the proper Purchased flag
                    sSQL = "UPDATE Feeds SET IsPurchased = -1"
                    ' No transaction is used here. If the Composite_Feeds_Data update fails, Feeds
                    ' keeps its new flags and no marker is written, so the next call repeats both
                    ' updates, which set the same values again.
                    oDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                    If oDatabase.ErrorMsg = "" Then
                        bReturnValue = True
                    Else
                        bReturnValue = False
                        sErrorMsg = oDatabase.ErrorMsg
                        ' The message gets three localized texts from GetLangString joined by
                        ' spaces; only the last text id differs between the two updates (818 here,
                        ' 828 below).
                        sErrorMsg &= vbNewLine & vbNewLine & GetLangString(816) & Space(1) & GetLangString(827) & Space(1) & GetLangString(818)
                    End If
                    If bReturnValue Then
                        'Now we will update the Composite Feeds to have the proper Purchased flag
                        sSQL = "UPDATE Composite_Feeds_Data SET IsPurchased = -1"
                        oDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                        If oDatabase.ErrorMsg = "" Then
                            bReturnValue = True
                        Else
                            bReturnValue = False
                            sErrorMsg = oDatabase.ErrorMsg
                            sErrorMsg &= vbNewLine & vbNewLine & GetLangString(816) & Space(1) & GetLangString(827) & Space(1) & GetLangString(828)
                        End If
                    End If
                    If bReturnValue Then
                        ' Same marker write as the other steps: DBDate is set to today when
                        ' present, then DefaultPurchased is appended with True and only the
                        ' changes are saved.
                        sSQL = "SELECT * FROM DBInfo"
                        oData = oDatabase.GetDataTableUsingDataReader(sSQL, "DBInfo")
                        If Not oData Is Nothing Then
                            If oData.Rows.Count > 0 Then
                                oRows = oData.Select("DBKey=" & moGlobalGen.QuotedString("DBDate", False))
                                If oRows.Length > 0 Then
                                    sDate = Now.Date
                                    oRows(0).Item("DBValue") = sDate
                                    oRows = Nothing
                                End If
                            End If
                            oRow = oData.NewRow
                            oRow.Item("DBKey") = "DefaultPurchased"
                            oRow.Item("DBValue") = "True"
                            oData.Rows.Add(oRow)
                            oRow = Nothing
                        End If
                        ' A failure here returns False with the database message, even though both
                        ' IsPurchased updates have already been applied.
                        oDatabase.Save_To_Database(oData.GetChanges, sSQL)
                        If oDatabase.ErrorMsg = "" Then
                            bReturnValue = True
                        Else
                            bReturnValue = False
                            sErrorMsg = oDatabase.ErrorMsg
                        End If
                    End If
                    oDatabase.CloseConnection()
                Else
                    bReturnValue = True
                    oDatabase.CloseConnection()
                End If
            Else
                bReturnValue = False
                sErrorMsg = oDatabase.ErrorMsg
            End If
            oDatabase = Nothing
        Catch ex As Exception
            bReturnValue = False
            ' An unexpected exception is logged and gives False, leaving sErrorMsg as it was.
            moException.HandleException(ex)
        Finally
            UpdateDefaultValuesToPurchasedFlag = bReturnValue
        End Try
    End Function
#End Region

End Module
