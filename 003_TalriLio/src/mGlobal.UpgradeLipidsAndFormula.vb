' Applies one-time upgrades to an existing feed database. They copy OtherLipid_ID into four new
' lipid ID columns, zero new nutrient columns, recompute OtherLipid from the fatty-acid columns
' and copy Display_Formula from Feeds into Composite_Feeds_Data; for Access databases only, they
' also set the Jet Allow Zero Length property on every column. Each function opens the shared
' cInit.Database connection, reads its marker key from DBInfo, and does its work only when that
' value is not TRUE after trimming and upper-casing. After success it loads DBInfo into a
' DataTable, stamps the DBDate row with today's date, adds a marker row whose value is True, saves
' only the changed rows and closes the connection, so later calls skip the step. Each returns True
' when the step is done now or was done before, and otherwise False, with a reason in the ByRef
' sErrorMsg on most failure paths.
Imports System.Reflection
Imports ADODB
Imports ADOX
Imports Newtonsoft.Json
Imports ZenroMex
Imports LanriVex


Partial Public Module mGlobal

    ''' <summary>
    ''' Runs only when none of the four markers C18_4_ID Updated, DHA_ID Updated, EPA_ID Updated and
    ''' DPA_ID Updated reads TRUE. If any one of them does, the step counts as done and the function
    ''' returns True without writing.
    ''' </summary>
    Private Function UpdateMasterFeedbank_IDFAs_Values(ByRef sErrorMsg As String) As Boolean
        Dim bRetValue As Boolean = False
        Dim sSqlStmt As String = ""
        Dim bValue As String = ""
        Dim sDHA_True_NullKey As String = ""
        Dim sC18_4_ID_True_NullKey As String = ""
        Dim sEPA_ID_True_NullKey As String = ""
        Dim sDPA_ID_True_NullKey As String = ""
        Dim dtInfo As DataTable = Nothing
        Dim dr As DataRow
        Dim drw As DataRow()
        Dim bHaveData As Boolean = False
        Dim sCurrDate As String = ""
        Dim currTime As DateTime
        Try
            Dim Database As PriroZo.cDatabase = Nothing
            Database = cInit.Database
            If Database.OpenConnection = True Then
                sSqlStmt = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("C18_4_ID Updated", False)
                ' Concatenating with "" turns a Nothing result for a missing key into an empty
                ' string. An absent marker is therefore treated as not done, the same as any value
                ' other than TRUE.
                bValue = "" & Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSqlStmt)
                sSqlStmt = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("DHA_ID Updated", False)
                sDHA_True_NullKey = "" & Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSqlStmt)

                sSqlStmt = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("EPA_ID Updated", False)
                sEPA_ID_True_NullKey = "" & Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSqlStmt)

                sSqlStmt = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("DPA_ID Updated", False)
                sDPA_ID_True_NullKey = "" & Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSqlStmt)


                ' All four inequalities must hold. For example, markers "", "", "true " and ""
                ' make the EPA marker "TRUE" after Trim and UCase, so the whole condition is False
                ' and the Else branch returns True.
                If UCase(bValue.Trim) <> "TRUE" And UCase(sDHA_True_NullKey.Trim) <> "TRUE" And UCase(sEPA_ID_True_NullKey.Trim) <> "TRUE" And UCase(sDPA_ID_True_NullKey.Trim) <> "TRUE" Then
                    'Update the new nutrient IDs in Feeds_Data_1 table
                    sSqlStmt = "UPDATE Feeds_Data_1 SET C18_4_ID = OtherLipid_ID,DHA_ID = OtherLipid_ID,EPA_ID = OtherLipid_ID,DPA_ID = OtherLipid_ID"
                    ' Sets all four new ID columns in every Feeds_Data_1 row to that row's
                    ' OtherLipid_ID, since there is no WHERE clause. Success is judged by the
                    ' wrapper's ErrorMsg being empty, not by an exception.
                    Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlStmt)
                    If Database.ErrorMsg = "" Then
                        bRetValue = True
                    Else
                        bRetValue = False
                        sErrorMsg = Database.ErrorMsg
                        ' The localized step text is appended after a blank line, so the caller
                        ' sees the database message first and the step description second.
                        sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & GetLangString("Error occured while updating IDFA values")
                    End If
                    ' Markers are written only after the update succeeded, so a failed update
                    ' leaves them unset and is attempted again on the next call.
                    If bRetValue = True Then
                        'upate db info table
                        sSqlStmt = "SELECT * FROM DBInfo"
                        ' DBInfo is loaded whole so that the DBDate row can be edited and the new
                        ' marker rows added in one DataTable before a single save.
                        dtInfo = Database.GetDataTableUsingDataReader(sSqlStmt, "DBInfo")
                        If dtInfo IsNot Nothing Then
                            If dtInfo.Rows.Count > 0 Then
                                ' DBDate is updated only if that key already exists; a DBInfo
                                ' table without such a row gets no date.
                                drw = dtInfo.Select("DBKey=" & moGlobalGen.QuotedString("DBDate", False))
                                If drw.Length > 0 Then
                                    currTime = Now()
                                    ' CStr of the Date part formats it with the current culture's
                                    ' short date pattern, so the stored text depends on the
                                    ' machine's regional settings.
                                    sCurrDate = CStr(currTime.Date)
                                    drw(0).Item("DBValue") = sCurrDate
                                    drw = Nothing
                                End If
                            End If
                            'add keys
                            dr = dtInfo.NewRow()
                            ' One row is appended per marker key, each holding the text True that
                            ' the checks above compare case-insensitively.
                            dr.Item("DBKey") = "C18_4_ID Updated"
                            dr.Item("DBValue") = "True"
                            dtInfo.Rows.Add(dr)
                            dr = Nothing

                            dr = dtInfo.NewRow()
                            dr.Item("DBKey") = "DHA_ID Updated"
                            dr.Item("DBValue") = "True"
                            dtInfo.Rows.Add(dr)
                            dr = Nothing

                            dr = dtInfo.NewRow()
                            dr.Item("DBKey") = "EPA_ID Updated"
                            dr.Item("DBValue") = "True"
                            dtInfo.Rows.Add(dr)
                            dr = Nothing

                            dr = dtInfo.NewRow()
                            dr.Item("DBKey") = "DPA_ID Updated"
                            dr.Item("DBValue") = "True"
                            dtInfo.Rows.Add(dr)
                            dr = Nothing
                        End If
                        ' GetChanges passes only the edited DBDate row and the added rows,
                        ' together with the same SELECT text that loaded the table. The save's
                        ' ErrorMsg then decides the result, replacing the earlier True.
                        Database.Save_To_Database(dtInfo.GetChanges, sSqlStmt)
                        If Database.ErrorMsg = "" Then
                            bRetValue = True
                        Else
                            bRetValue = False
                            sErrorMsg = Database.ErrorMsg
                        End If
                    End If
                    Database.CloseConnection()
                Else
                    ' An already-upgraded database only has its connection closed and reports
                    ' success, so repeated calls leave the data unchanged.
                    bRetValue = True
                    Database.CloseConnection()
                End If
            Else
                bRetValue = False
                sErrorMsg = Database.ErrorMsg
            End If
            Database = Nothing
        Catch ex As Exception
            bRetValue = False
            moException.HandleException(ex)
            cInit.Database.CloseConnection()
        Finally
            ' Assigning the function name in Finally makes bRetValue the return value on every
            ' path, including after a caught exception.
            UpdateMasterFeedbank_IDFAs_Values = bRetValue
        End Try
    End Function
    ''' <summary>
    ''' Zeroes the new nutrient columns in every row once, under the DefaultNutValues marker: C18_4
    ''' and DPA in Feeds_Data_1, and Calibrate_Starch, Calibrate_Fiber, GPN and FPN in Feeds_Data_2.
    ''' </summary>
    Private Function UpdateDefaultValuesToNewNutrient(ByRef sErrorMsg As String) As Boolean
        Dim bRetValue As Boolean = False
        Dim sSqlStmt As String = ""
        Dim bValue As String = ""
        Dim dtInfo As DataTable = Nothing
        Dim dr As DataRow
        Dim drw As DataRow()
        Dim bHaveData As Boolean = False
        Dim sCurrDate As String = ""
        Dim currTime As DateTime
        Try
            Dim Database As PriroZo.cDatabase = Nothing
            Database = cInit.Database
            If Database.OpenConnection = True Then
                sSqlStmt = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("DefaultNutValues", False)
                bValue = "" & Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSqlStmt)

                ' Same marker rule as the other steps: only TRUE, ignoring case and surrounding
                ' spaces, skips the work.
                If UCase(bValue.Trim) <> "TRUE" Then
                    'Update the New Nutrient values in Feeds_Data_1 table
                    sSqlStmt = "UPDATE Feeds_Data_1 SET C18_4 = 0,DPA=0"
                    ' Every existing C18_4 and DPA value becomes 0. UpdateOtherLipidValues reads
                    ' both columns in its sum, so its result depends on whether this step has
                    ' already run.
                    Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlStmt)
                    If Database.ErrorMsg = "" Then
                        bRetValue = True
                    Else
                        bRetValue = False
                        sErrorMsg = Database.ErrorMsg
                        sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & GetLangString("Error occured while updating New nutrient values in Feeds_Data_1 table")
                    End If
                    If bRetValue = True Then
                        'Update the New Nutrient values in Feeds_Data_2 table
                        sSqlStmt = "UPDATE Feeds_Data_2 SET Calibrate_Starch = 0,Calibrate_Fiber=0,GPN=0,FPN=0"
                        ' Feeds_Data_2 is updated only if the Feeds_Data_1 update left ErrorMsg
                        ' empty. A failure here leaves the marker unset, so the next call repeats
                        ' both updates.
                        Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlStmt)
                        If Database.ErrorMsg = "" Then
                            bRetValue = True
                        Else
                            bRetValue = False
                            sErrorMsg = Database.ErrorMsg
                            sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & GetLangString("Error occured while updating New nutrient values in Feeds_Data_2 table")
                        End If
                    End If
                    If bRetValue = True Then
                        'upate db info table
                        sSqlStmt = "SELECT * FROM DBInfo"
                        dtInfo = Database.GetDataTableUsingDataReader(sSqlStmt, "DBInfo")
                        If dtInfo IsNot Nothing Then
                            If dtInfo.Rows.Count > 0 Then
                                drw = dtInfo.Select("DBKey=" & moGlobalGen.QuotedString("DBDate", False))
                                If drw.Length > 0 Then
                                    currTime = Now()
                                    sCurrDate = CStr(currTime.Date)
                                    drw(0).Item("DBValue") = sCurrDate
                                    drw = Nothing
                                End If
                            End If
                            'add keys
                            dr = dtInfo.NewRow()
                            dr.Item("DBKey") = "DefaultNutValues"
                            dr.Item("DBValue") = "True"
                            dtInfo.Rows.Add(dr)
                            dr = Nothing
                        End If
                        ' Saves the DBDate change and the new DefaultNutValues row; its ErrorMsg
                        ' gives the final result.
                        Database.Save_To_Database(dtInfo.GetChanges, sSqlStmt)
                        If Database.ErrorMsg = "" Then
                            bRetValue = True
                        Else
                            bRetValue = False
                            sErrorMsg = Database.ErrorMsg
                        End If
                    End If
                    Database.CloseConnection()
                Else
                    bRetValue = True
                    Database.CloseConnection()
                End If
            Else
                bRetValue = False
                sErrorMsg = Database.ErrorMsg
            End If
            Database = Nothing
        Catch ex As Exception
            bRetValue = False
            moException.HandleException(ex)
            cInit.Database.CloseConnection()
        Finally
            UpdateDefaultValuesToNewNutrient = bRetValue
        End Try
    End Function
    ''' <summary>
    ''' Recomputes OtherLipid in Feeds_Data_1 once, under the 2OtherLipid marker, as what is left
    ''' from 100 after thirteen fatty-acid columns. DHA and EPA come from the Feeds_Data_3 row with
    ''' the same Mill_ID, SourceID and Name. Negative results are then clamped to zero.
    ''' </summary>
    Private Function UpdateOtherLipidValues(ByRef sErrorMsg As String) As Boolean
        Dim bRetValue As Boolean = False
        Dim sSqlStmt As String = ""
        Dim bValue As String = ""
        Dim dtInfo As DataTable = Nothing
        Dim dr As DataRow
        Dim drw As DataRow()
        Dim bHaveData As Boolean = False
        Dim sCurrDate As String = ""
        Dim currTime As DateTime
        Try
            Dim Database As PriroZo.cDatabase = Nothing
            Database = cInit.Database
            If Database.OpenConnection = True Then
                sSqlStmt = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("2OtherLipid", False)
                bValue = "" & Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSqlStmt)

                If UCase(bValue.Trim) <> "TRUE" Then
                    ' Access accepts an UPDATE over an INNER JOIN, so the statement text is chosen
                    ' per DatabaseType.
                    If cInit.Database.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.Access Then
                        ' The inner join limits the update to Feeds_Data_1 rows that have a
                        ' matching Feeds_Data_3 row. For example, if the thirteen columns sum to
                        ' 97.5, OtherLipid becomes 2.5.
                        sSqlStmt = "UPDATE Feeds_Data_1 INNER JOIN Feeds_Data_3 ON (Feeds_Data_3.Mill_ID = Feeds_Data_1.Mill_ID) AND (Feeds_Data_3.SourceID = Feeds_Data_1.SourceID) AND (Feeds_Data_3.Name = Feeds_Data_1.Name)  SET OtherLipid = (100 - (C12_0 + C14_0 + C16_0+ C16_1 + C18_0 + C18_1_Trans + C18_1_Cis + C18_2+ C18_3 + C18_4 + Feeds_Data_3.DHA + Feeds_Data_3.EPA + DPA))"
                    ElseIf cInit.Database.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.SQLServer Then
                        ' The SQL Server form uses a correlated subquery. A Feeds_Data_1 row with
                        ' no match in Feeds_Data_3 keeps its value, as with Access, and more than
                        ' one match makes the statement fail. A NULL in any summed column gives NULL.
                        sSqlStmt = "UPDATE Feeds_Data_1   SET OtherLipid = (select (100 - (C12_0 + C14_0 + C16_0+ C16_1 + C18_0 + C18_1_Trans + C18_1_Cis + C18_2+ C18_3 + C18_4 + Feeds_Data_3.DHA + Feeds_Data_3.EPA + DPA)) FROM Feeds_Data_3  WHERE (Feeds_Data_3.Mill_ID = Feeds_Data_1.Mill_ID) AND (Feeds_Data_3.SourceID = Feeds_Data_1.SourceID) AND (Feeds_Data_3.Name = Feeds_Data_1.Name)) " & _
                            " WHERE EXISTS (select 0 FROM Feeds_Data_3 WHERE (Feeds_Data_3.Mill_ID = Feeds_Data_1.Mill_ID) AND (Feeds_Data_3.SourceID = Feeds_Data_1.SourceID) AND (Feeds_Data_3.Name = Feeds_Data_1.Name)) "
                    End If
                    ' The recompute is judged by ErrorMsg, as in the other steps, and the clamp
                    ' below runs only after it succeeds.
                    Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlStmt)
                    If Database.ErrorMsg = "" Then
                        bRetValue = True
                    Else
                        bRetValue = False
                        sErrorMsg = Database.ErrorMsg
                        sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & GetLangString("Error occured while updating OtherLipid nutrient values in Feeds_Data_1 table")
                    End If
                    If bRetValue = True Then
                        'Update the OtherLipid <=0 values in Feeds_Data_1 table
                        sSqlStmt = "UPDATE Feeds_Data_1  SET OtherLipid = 0 WHERE OtherLipid <= 0"
                        ' A sum above 100 gives a negative remainder, for example 101.2 gives
                        ' -1.2. This pass sets such rows, and exact zeros, to 0 across every
                        ' Feeds_Data_1 row, not only the rows matched above.
                        Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlStmt)
                        If Database.ErrorMsg = "" Then
                            bRetValue = True
                        Else
                            bRetValue = False
                            sErrorMsg = Database.ErrorMsg
                            sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & GetLangString("Error occured while updating OtherLipid nutrient values in Feeds_Data_1 table")
                        End If
                    End If
                    If bRetValue = True Then
                        'upate db info table
                        sSqlStmt = "SELECT * FROM DBInfo"
                        dtInfo = Database.GetDataTableUsingDataReader(sSqlStmt, "DBInfo")
                        If dtInfo IsNot Nothing Then
                            If dtInfo.Rows.Count > 0 Then
                                drw = dtInfo.Select("DBKey=" & moGlobalGen.QuotedString("DBDate", False))
                                If drw.Length > 0 Then
                                    currTime = Now()
                                    sCurrDate = CStr(currTime.Date)
                                    drw(0).Item("DBValue") = sCurrDate
                                    drw = Nothing
                                End If
                            End If
                            'add keys
                            dr = dtInfo.NewRow()
                            dr.Item("DBKey") = "2OtherLipid"
                            dr.Item("DBValue") = "True"
                            dtInfo.Rows.Add(dr)
                            dr = Nothing
                        End If
                        ' The 2OtherLipid marker is saved only after both the recompute and the
                        ' clamp succeeded, so either failure leaves the step to run again.
                        Database.Save_To_Database(dtInfo.GetChanges, sSqlStmt)
                        If Database.ErrorMsg = "" Then
                            bRetValue = True
                        Else
                            bRetValue = False
                            sErrorMsg = Database.ErrorMsg
                        End If
                    End If
                    Database.CloseConnection()
                Else
                    bRetValue = True
                    Database.CloseConnection()
                End If
            Else
                bRetValue = False
                sErrorMsg = Database.ErrorMsg
            End If
            Database = Nothing
        Catch ex As Exception
            bRetValue = False
            moException.HandleException(ex)
            cInit.Database.CloseConnection()
        Finally
            UpdateOtherLipidValues = bRetValue
        End Try
    End Function
    ''' <summary>
    ''' Copies Display_Formula from Feeds into Composite_Feeds_Data for rows that match on Mill_ID,
    ''' SourceID and Name, once, under the DisplayFormula marker.
    ''' </summary>
    Private Function UpdateDisplayFormulaInCompositeFeedsData(ByRef sErrorMsg As String) As Boolean
        Dim bRetValue As Boolean = False
        Dim sSqlStmt As String = ""
        Dim bValue As String = ""
        Dim dtInfo As DataTable = Nothing
        Dim dr As DataRow
        Dim drw As DataRow()
        Dim bHaveData As Boolean = False
        Dim sCurrDate As String = ""
        Dim currTime As DateTime
        Try
            Dim Database As PriroZo.cDatabase = Nothing
            Database = cInit.Database
            If Database.OpenConnection = True Then
                sSqlStmt = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("DisplayFormula", False)
                bValue = "" & Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSqlStmt)

                If UCase(bValue.Trim) <> "TRUE" Then
                    If cInit.Database.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.Access Then
                        ' The inner join updates only matched composite rows and overwrites
                        ' whatever Display_Formula they held.
                        sSqlStmt = "UPDATE Composite_Feeds_Data INNER JOIN Feeds  ON (Composite_Feeds_Data.Mill_ID = Feeds.Mill_ID) AND (Composite_Feeds_Data.SourceID = Feeds.SourceID) AND (Composite_Feeds_Data.Name = Feeds.Name)  SET Composite_Feeds_Data.Display_Formula = Feeds.Display_Formula"
                    ElseIf cInit.Database.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.SQLServer Then
                        ' This does the same as the Access form: composite rows with no matching
                        ' Feeds row keep their value. Duplicate matches make the statement fail.
                        sSqlStmt = "UPDATE Composite_Feeds_Data   SET Composite_Feeds_Data.Display_Formula = (select Display_Formula  FROM Feeds   WHERE (Feeds.Mill_ID = Composite_Feeds_Data.Mill_ID) AND (Feeds.SourceID = Composite_Feeds_Data.SourceID) AND (Feeds.Name = Composite_Feeds_Data.Name)) " & _
                            " WHERE EXISTS (select 0 FROM Feeds WHERE (Feeds.Mill_ID = Composite_Feeds_Data.Mill_ID) AND (Feeds.SourceID = Composite_Feeds_Data.SourceID) AND (Feeds.Name = Composite_Feeds_Data.Name)) "
                    End If
                    Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlStmt)
                    If Database.ErrorMsg = "" Then
                        bRetValue = True
                    Else
                        bRetValue = False
                        sErrorMsg = Database.ErrorMsg
                        ' The localized text names the composite table so the caller can tell this
                        ' step's failure from the other steps' failures.
                        sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & GetLangString("Error occured while updating Display_Formula values in Composite_Feeds_Data table")
                    End If
                    If bRetValue = True Then
                        'upate db info table
                        sSqlStmt = "SELECT * FROM DBInfo"
                        dtInfo = Database.GetDataTableUsingDataReader(sSqlStmt, "DBInfo")
                        If dtInfo IsNot Nothing Then
                            If dtInfo.Rows.Count > 0 Then
                                drw = dtInfo.Select("DBKey=" & moGlobalGen.QuotedString("DBDate", False))
                                If drw.Length > 0 Then
                                    currTime = Now()
                                    sCurrDate = CStr(currTime.Date)
                                    drw(0).Item("DBValue") = sCurrDate
                                    drw = Nothing
                                End If
                            End If
                            'add keys
                            dr = dtInfo.NewRow()
                            dr.Item("DBKey") = "DisplayFormula"
                            dr.Item("DBValue") = "True"
                            dtInfo.Rows.Add(dr)
                            dr = Nothing
                        End If
                        ' Saves the DBDate change and the new DisplayFormula row; the save's
                        ' ErrorMsg decides the result.
                        Database.Save_To_Database(dtInfo.GetChanges, sSqlStmt)
                        If Database.ErrorMsg = "" Then
                            bRetValue = True
                        Else
                            bRetValue = False
                            sErrorMsg = Database.ErrorMsg
                        End If
                    End If
                    Database.CloseConnection()
                Else
                    bRetValue = True
                    Database.CloseConnection()
                End If
            Else
                bRetValue = False
                sErrorMsg = Database.ErrorMsg
            End If
            Database = Nothing
        Catch ex As Exception
            bRetValue = False
            moException.HandleException(ex)
            cInit.Database.CloseConnection()
        Finally
            UpdateDisplayFormulaInCompositeFeedsData = bRetValue
        End Try
    End Function
    'Set the Jet "Allow Zero Length" property on the columns of an Access database, once.
    Private Function UpdateStringColumnsAllowZeroLength(ByRef sErrorMsg As String) As Boolean
        ' The ADODB connection and ADOX catalog are used only on the Access path, where the
        ' catalog reads the schema through a second connection opened with the wrapper's
        ' connection string.
        Dim bRetValue As Boolean = False
        Dim sSqlStmt As String = ""
        Dim bValue As String = ""
        Dim dtInfo As DataTable = Nothing
        Dim dr As DataRow
        Dim drw As DataRow()
        Dim bHaveData As Boolean = False
        Dim sCurrDate As String = ""
        Dim currTime As DateTime
        Dim StrConnection As String
        Dim oConnectionAccess As New ADODB.Connection
        Dim oCatalog As New ADOX.Catalog
        Dim ltnames As New List(Of String)
        Dim lrnames As New List(Of String)
        Dim sStringColumnNames As String
        Try
            Dim Database As PriroZo.cDatabase = Nothing
            Database = cInit.Database
            If Database.OpenConnection = True Then
                ' Only Access databases get the property change. Any other type returns True
                ' without reading or writing the AllowZeroLength marker.
                If Database.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.Access Then
                    sSqlStmt = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("AllowZeroLength", False)
                    bValue = "" & Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSqlStmt)
                    If UCase(bValue.Trim()) <> "TRUE" Then
                        If Database.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.Access Then
                            ' The connection string is taken from the wrapper's open Access
                            ' connection, so the ADOX pass addresses the same database.
                            StrConnection = Database.AccessConnection.ConnectionString
                        End If
                        oConnectionAccess.ConnectionString = StrConnection
                        ' If the second connection fails to open, the error is logged and its
                        ' message returned in sErrorMsg. The wrapper connection is closed before
                        ' returning False, and the marker stays unset.
                        Try
                            oConnectionAccess.Open(StrConnection)
                        Catch ex As Exception
                            moException.HandleException(ex)
                            sErrorMsg = ex.Message
                            Database.CloseConnection()
                            Return False
                        End Try
                        oCatalog.ActiveConnection = oConnectionAccess

                        ' Every column of every table the catalog lists is visited.
                        For Each TableAdox As Table In oCatalog.Tables
                            For Each ColumnAdox As Column In TableAdox.Columns
                                ' Each assignment has its own handler, so a column that rejects
                                ' the property is logged and the loop continues. Such failures do
                                ' not change the result, which is set to True after the loop.
                                Try
                                    ColumnAdox.Properties("Jet OLEDB:Allow Zero Length").Value = True
                                Catch ex As Exception
                                    moException.HandleException(ex)
                                End Try
                            Next
                        Next

                        ' The ADO connection is closed and released before DBInfo is edited
                        ' through the wrapper.
                        oConnectionAccess.Close()
                        oCatalog = Nothing
                        oConnectionAccess = Nothing
                        bRetValue = True
                        ' oDatabase takes cInit.Database again and is used for the DBInfo load,
                        ' the save and the close below.
                        Dim oDatabase As PriroZo.cDatabase = Nothing
                        oDatabase = cInit.Database
                        If bRetValue = True Then
                            sSqlStmt = "SELECT * FROM DBInfo"
                            dtInfo = oDatabase.GetDataTableUsingDataReader(sSqlStmt, "DBInfo")
                            If dtInfo IsNot Nothing Then
                                If dtInfo.Rows.Count > 0 Then
                                    drw = dtInfo.Select("DBKey=" & moGlobalGen.QuotedString("DBDate", False))
                                    If drw.Length > 0 Then
                                        currTime = Now()
                                        sCurrDate = CStr(currTime.Date)
                                        drw(0).Item("DBValue") = sCurrDate
                                        drw = Nothing
                                    End If
                                End If
                                'add keys
                                dr = dtInfo.NewRow()
                                dr.Item("DBKey") = "AllowZeroLength"
                                dr.Item("DBValue") = "True"
                                dtInfo.Rows.Add(dr)
                                dr = Nothing
                            End If
                            ' Only the changed DBDate row and the new AllowZeroLength row are
                            ' saved, and the save's ErrorMsg decides the result.
                            oDatabase.Save_To_Database(dtInfo.GetChanges, sSqlStmt)
                            If oDatabase.ErrorMsg = "" Then
                                bRetValue = True
                            Else
                                bRetValue = False
                                sErrorMsg = oDatabase.ErrorMsg
                            End If
                        End If
                        ' Both wrapper references are closed whether the save succeeded or not.
                        oDatabase.CloseConnection()
                        Database.CloseConnection()
                        oDatabase = Nothing
                    Else
                        bRetValue = True
                        Database.CloseConnection()
                    End If
                Else
                    ' Non-Access databases report success without a marker, so this branch is
                    ' taken again on every call.
                    bRetValue = True
                    Database.CloseConnection()
                End If
            Else
                bRetValue = False
                sErrorMsg = cInit.Database.ErrorMsg
            End If

        Catch ex As Exception
            ' The exception is logged and False returned; sErrorMsg keeps whatever it held.
            bRetValue = False
            moException.HandleException(ex)
        Finally
            UpdateStringColumnsAllowZeroLength = bRetValue
        End Try
    End Function
End Module
