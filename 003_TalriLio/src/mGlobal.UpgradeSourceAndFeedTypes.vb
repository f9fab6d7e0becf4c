' Runs one-time upgrade steps against the feed database. Each step is a private function that
' returns True on success and fills sErrorMsg on failure. Every step opens the shared connection
' from cInit.Database, reads a marker value from DBInfo under its own key, and does its work only
' when that value is not TRUE. The data changes run in sequence, each one gated on the previous
' one having left the connection's ErrorMsg empty. Only when all of them succeed is the marker row
' added to DBInfo, with a refreshed DBDate row, and saved in one call, so a step that fails part
' way runs again on the next call. Option Strict Off lets dates and row values pass implicitly
' into string fields and parameters.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Reflection
Imports LanriVex
Imports PriroZo.mCommonGlobals
Imports PriroZo.mWindowsAPI
Imports BCrypt


Partial Public Module mGlobal

    ''' <summary>
    ''' Blanks TAG_ID on every row of Feeds and then of Composite_Feeds, guarded by the DBInfo key
    ''' TAGBlank. The marker is written only after both updates succeed. If Composite_Feeds fails,
    ''' both tables are blanked again on the next run, which gives the same result as blanking them
    ''' once.
    ''' </summary>
    Private Function UpdateTAGToBlank(ByRef sErrorMsg As String) As Boolean
        Dim bReturnCode As Boolean = False
        Dim sCommand As String = ""
        Dim sOldDBValue As String = ""
        Dim odt As DataTable = Nothing
        Dim orow() As DataRow
        Dim nrow As DataRow
        Dim sCurrDBDate As String = ""
        Dim odbInfo As PriroZo.cDatabase

        Try
            odbInfo = cInit.Database

            If odbInfo.OpenConnection() = True Then
                'DBValue for TAGBlank
                sCommand = "SELECT DBValue FROM DBInfo WHERE DBKey =" + moGlobalGen.QuotedString("TAGBlank", False)
                ' Prefixing with an empty string turns a Nothing result, such as a missing key,
                ' into an empty string, so the Trim and UCase below do not throw. A stored " true
                ' " becomes TRUE and skips the step, while a missing key or a value like "Yes"
                ' lets it run.
                sOldDBValue = "" & odbInfo.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sCommand)

                'if NO value then UPDATE
                If UCase(sOldDBValue.Trim()) <> "TRUE" Then
                    ' There is no WHERE clause, so every Feeds row loses its TAG_ID, not only rows
                    ' where one was set.
                    sCommand = "UPDATE Feeds SET TAG_ID = '' "
                    odbInfo.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sCommand)
                    ' The outcome is read from the connection's ErrorMsg text, not from a return
                    ' value; an empty message counts as success.
                    If odbInfo.ErrorMsg = "" Then
                        bReturnCode = True
                    Else
                        bReturnCode = False
                        ' The database text comes first, then a blank line, then three localized
                        ' strings looked up by number. The middle and last entries differ per step
                        ' and table, so each failing statement gives its own message.
                        sErrorMsg = odbInfo.ErrorMsg + vbCrLf + vbCrLf + GetLangString(816) + Space(1) + GetLangString(820) + Space(1) + GetLangString(818)
                    End If

                    ' Runs only when the Feeds update succeeded, so a Feeds failure keeps its own
                    ' message instead of being overwritten by a later one.
                    If bReturnCode Then
                        sCommand = "UPDATE Composite_Feeds SET TAG_ID = ''"
                        odbInfo.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sCommand)
                        If odbInfo.ErrorMsg = "" Then
                            bReturnCode = True
                        Else
                            bReturnCode = False
                            sErrorMsg = odbInfo.ErrorMsg + vbCrLf + vbCrLf + GetLangString(816) + Space(1) + GetLangString(820) + Space(1) + GetLangString(821)
                        End If
                    End If

                    ' Marker bookkeeping happens only after every data change succeeded; otherwise
                    ' the key stays unset and the whole step repeats on the next call.
                    If bReturnCode Then
                        'Update DBInfo
                        sCommand = "SELECT * FROM DBInfo"
                        ' The whole DBInfo table is loaded so its DBDate row can be edited in
                        ' memory and a new row appended before a single save.
                        odt = odbInfo.GetDataTableUsingDataReader(sCommand, "DBInfo")
                        If odt IsNot Nothing Then

                            'Need to update the DBDate if rows already exist
                            If odt.Rows.Count > 0 Then
                                ' Looks up the DBDate row by key. If there is none, no date is
                                ' written and only the marker row is added.
                                orow = odt.Select("DBKey=" + moGlobalGen.QuotedString("DBDate", False))
                                If orow.Length > 0 Then
                                    ' The implicit conversion stores today's date with no time
                                    ' part, as text in the current culture's date format.
                                    sCurrDBDate = Now.Date
                                    orow(0)("DBValue") = sCurrDBDate
                                    orow = Nothing
                                End If
                            End If

                            'Insert new row for TAGBlank
                            nrow = odt.NewRow()
                            ' Storing True under this step's key is what makes the check at the
                            ' top of the function skip the step on later calls.
                            nrow("DBKey") = "TAGBlank"
                            nrow("DBValue") = "True"
                            odt.Rows.Add(nrow)
                            nrow = Nothing
                        End If

                        ' GetChanges passes only the edited DBDate row and the added marker row.
                        ' The DBInfo SELECT text is handed along so the save targets that table.
                        odbInfo.Save_To_Database(odt.GetChanges(), sCommand)

                        If odbInfo.ErrorMsg = "" Then
                            bReturnCode = True
                        Else
                            bReturnCode = False
                            sErrorMsg = odbInfo.ErrorMsg
                        End If
                    End If

                    ' The connection is closed here on the path that applied the step.
                    odbInfo.CloseConnection()
                Else
                    ' The marker is already TRUE, so nothing is changed and the step counts as
                    ' done.
                    bReturnCode = True
                    odbInfo.CloseConnection()
                End If
            Else
                ' The connection could not be opened, so its ErrorMsg is passed back as is and no
                ' marker is read.
                bReturnCode = False
                sErrorMsg = odbInfo.ErrorMsg
            End If

            odbInfo = Nothing

        Catch ex As Exception
            bReturnCode = False
            ' Closes the connection if the exception came after it was obtained, then passes the
            ' exception to the shared handler; the False result is still returned through Finally.
            If odbInfo IsNot Nothing Then odbInfo.CloseConnection()
            moException.HandleException(ex)
        Finally
            ' Assigning the function name in Finally sets the return value on every path,
            ' including after an exception.
            UpdateTAGToBlank = bReturnCode
        End Try

    End Function

    ''' <summary>
    ''' One-time step guarded by the DBInfo key JALNENEXSourceName. It fills missing source ID, name
    ''' and create date values on Feeds.
    ''' </summary>
    Private Function UpdateDefaultJALNENEXSourceIDAndName(ByRef sErrorMsg As String) As Boolean
        Dim bReturnCode As Boolean = False
        Dim sCommand As String = ""
        Dim sOldDBValue As String = ""
        Dim odt As DataTable = Nothing
        Dim orow() As DataRow
        Dim nrow As DataRow
        Dim sCurrDBDate As String = ""
        Dim odbInfo As PriroZo.cDatabase

        Try
            odbInfo = cInit.Database

            If odbInfo.OpenConnection() = True Then
                'DBValue for JALNENEXSourceName
                sCommand = "SELECT DBValue FROM DBInfo WHERE DBKey =" + moGlobalGen.QuotedString("JALNENEXSourceName", False)
                sOldDBValue = "" & odbInfo.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sCommand)

                'if NO value then UPDATE
                If UCase(sOldDBValue.Trim()) <> "TRUE" Then
                    ' Only rows where the column is NULL are touched, so existing source IDs are
                    ' kept and a rerun after a partial failure leaves filled values alone.
                    sCommand = "UPDATE Feeds SET JALNENEX_SourceID = 'NONE' where JALNENEX_SourceID IS NULL"
                    odbInfo.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sCommand)
                    If odbInfo.ErrorMsg = "" Then
                        bReturnCode = True
                    Else
                        bReturnCode = False
                        ' Each of the three column updates uses a different middle string, so the
                        ' message shows which update failed.
                        sErrorMsg = odbInfo.ErrorMsg + vbCrLf + vbCrLf + GetLangString(816) + Space(1) + GetLangString(822) + Space(1) + GetLangString(818)
                    End If

                    ' Each later update runs only if every earlier one succeeded, so the first
                    ' failure's message is the one returned.
                    If bReturnCode Then
                        sCommand = "UPDATE Feeds SET JALNENEX_Name = 'NONE' where JALNENEX_Name IS NULL"
                        odbInfo.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sCommand)
                        If odbInfo.ErrorMsg = "" Then
                            bReturnCode = True
                        Else
                            bReturnCode = False
                            sErrorMsg = odbInfo.ErrorMsg + vbCrLf + vbCrLf + GetLangString(816) + Space(1) + GetLangString(823) + Space(1) + GetLangString(818)
                        End If
                    End If

                    If bReturnCode Then
                        ' Missing create dates get a fixed value written as a text literal, which
                        ' the database converts to its date column.
                        sCommand = "UPDATE Feeds SET JALNENEX_CreateDate = '1/1/1900' where JALNENEX_CreateDate IS NULL"
                        odbInfo.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sCommand)
                        If odbInfo.ErrorMsg = "" Then
                            bReturnCode = True
                        Else
                            bReturnCode = False
                            sErrorMsg = odbInfo.ErrorMsg + vbCrLf + vbCrLf + GetLangString(816) + Space(1) + GetLangString(824) + Space(1) + GetLangString(818)
                        End If
                    End If


                    ' Reached only when all three NULL fills succeeded; any failure leaves
                    ' JALNENEXSourceName unset so the fills run again next time.
                    If bReturnCode Then
                        'Update DBInfo
                        sCommand = "SELECT * FROM DBInfo"
                        odt = odbInfo.GetDataTableUsingDataReader(sCommand, "DBInfo")
                        If odt IsNot Nothing Then

                            'Need to update the DBDate if rows already exist
                            If odt.Rows.Count > 0 Then
                                orow = odt.Select("DBKey=" + moGlobalGen.QuotedString("DBDate", False))
                                If orow.Length > 0 Then
                                    sCurrDBDate = Now.Date
                                    orow(0)("DBValue") = sCurrDBDate
                                    orow = Nothing
                                End If
                            End If

                            'Insert new row for JALNENEXSourceName
                            nrow = odt.NewRow()
                            nrow("DBKey") = "JALNENEXSourceName"
                            nrow("DBValue") = "True"
                            odt.Rows.Add(nrow)
                            nrow = Nothing
                        End If

                        ' Saves only the changed DBInfo rows, the same way as the other steps in
                        ' this module.
                        odbInfo.Save_To_Database(odt.GetChanges(), sCommand)

                        If odbInfo.ErrorMsg = "" Then
                            bReturnCode = True
                        Else
                            bReturnCode = False
                            sErrorMsg = odbInfo.ErrorMsg
                        End If
                    End If

                    odbInfo.CloseConnection()
                Else
                    ' The marker is already TRUE, so the Feeds defaults are not reapplied.
                    bReturnCode = True
                    odbInfo.CloseConnection()
                End If
            Else
                bReturnCode = False
                sErrorMsg = odbInfo.ErrorMsg
            End If

            odbInfo = Nothing

        Catch ex As Exception
            bReturnCode = False
            moException.HandleException(ex)
        Finally
            UpdateDefaultJALNENEXSourceIDAndName = bReturnCode
        End Try

    End Function

    ''' <summary>
    ''' Sets the listed nutrient and additive columns of Feeds_Data_3 to zero, guarded by the DBInfo
    ''' key NewNutValues. Because the marker is written once, rows added later are not changed by
    ''' this step.
    ''' </summary>
    Private Function UpdateNewNutrientValues(ByRef sErrorMsg As String) As Boolean
        Dim bReturnCode As Boolean = False
        Dim sCommand As String = ""
        Dim sOldDBValue As String = ""
        Dim odt As DataTable = Nothing
        Dim orow() As DataRow
        Dim nrow As DataRow
        Dim sCurrDBDate As String = ""
        Dim odbInfo As PriroZo.cDatabase

        Try

            odbInfo = cInit.Database

            If odbInfo.OpenConnection() = True Then
                'DBValue for NewNutValues
                sCommand = "SELECT DBValue FROM DBInfo WHERE DBKey =" + moGlobalGen.QuotedString("NewNutValues", False)
                sOldDBValue = "" & odbInfo.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sCommand)

                'if NO value then UPDATE
                If UCase(sOldDBValue.Trim()) <> "TRUE" Then
                    ' One statement covers all the columns. It has no WHERE clause, so every
                    ' existing value in them is overwritten with zero, not only NULLs.
                    sCommand = "UPDATE Feeds_Data_3 SET CP_NPN = 0,BMD=0,Sulfamethazine=0,Laidlomycin=0,Poloxalene=0,Ractopamine=0,Menadione=0,Vit_C=0,Riboflavin=0,PantothenicAcid=0,Pyridoxine=0,FolicAcid=0,Vit_B12=0"
                    odbInfo.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sCommand)
                    If odbInfo.ErrorMsg = "" Then
                        bReturnCode = True
                    Else
                        bReturnCode = False
                        sErrorMsg = odbInfo.ErrorMsg + vbCrLf + vbCrLf + GetLangString(816) + Space(1) + GetLangString(825) + Space(1) + GetLangString(826)
                    End If

                    ' The marker is written only if the zeroing statement left no error, so a
                    ' failed run retries the whole update.
                    If bReturnCode Then
                        'Update DBInfo
                        sCommand = "SELECT * FROM DBInfo"
                        odt = odbInfo.GetDataTableUsingDataReader(sCommand, "DBInfo")
                        If odt IsNot Nothing Then

                            'Need to update the DBDate if rows already exist
                            If odt.Rows.Count > 0 Then
                                orow = odt.Select("DBKey=" + moGlobalGen.QuotedString("DBDate", False))
                                If orow.Length > 0 Then
                                    sCurrDBDate = Now.Date
                                    orow(0)("DBValue") = sCurrDBDate
                                    orow = Nothing
                                End If
                            End If

                            'Insert new row for NewNutValues
                            nrow = odt.NewRow()
                            nrow("DBKey") = "NewNutValues"
                            nrow("DBValue") = "True"
                            odt.Rows.Add(nrow)
                            nrow = Nothing
                        End If

                        ' Only the DBDate edit and the NewNutValues row are sent to the database.
                        odbInfo.Save_To_Database(odt.GetChanges(), sCommand)

                        If odbInfo.ErrorMsg = "" Then
                            bReturnCode = True
                        Else
                            bReturnCode = False
                            sErrorMsg = odbInfo.ErrorMsg
                        End If


                    End If

                    odbInfo.CloseConnection()
                Else
                    ' The marker is already TRUE, so existing nutrient values are left as they
                    ' are.
                    bReturnCode = True
                    odbInfo.CloseConnection()
                End If
            Else
                bReturnCode = False
                sErrorMsg = odbInfo.ErrorMsg
            End If

            odbInfo = Nothing

        Catch ex As Exception
            bReturnCode = False
            moException.HandleException(ex)
        Finally
            UpdateNewNutrientValues = bReturnCode
        End Try
    End Function

    ''' <summary>
    ''' One-time step guarded by the DBInfo key AddFDTypeCalf. It adds the calf liquid feed type; a master on
    ''' SQL Server gets the shipped startup template's feed types that it lacks, the calf type among them.
    ''' </summary>
    Private Function AddNewFeedType(ByRef sErrorMsg As String) As Boolean

        Dim bReturnCode As Boolean = False
        Dim sCommand As String = ""
        Dim sOldDBValue As String = ""
        Dim odt As DataTable = Nothing
        Dim orow() As DataRow
        Dim nrow As DataRow
        Dim sCurrDBDate As String = ""
        Dim odbInfo As PriroZo.cDatabase

        Try
            odbInfo = cInit.Database
            If odbInfo.OpenConnection() = True Then

                'DBValue for AddFDTypeCalf
                sCommand = "SELECT DBValue FROM DBInfo WHERE DBKey =" + moGlobalGen.QuotedString("AddFDTypeCalf", False)
                sOldDBValue = "" & odbInfo.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sCommand)

                'if NO value then UPDATE
                If UCase(sOldDBValue.Trim()) <> "TRUE" Then

                    ' The plain insert passes one value with no column list, which matches a
                    ' FeedType table of a single column; it is executed on the branch that is not
                    ' SQL Server.
                    sCommand = "INSERT INTO FEEDTYPE VALUES('Calf Liquid Feed')"
                    ' The branch is chosen from the connection's DatabaseType: SQL Server copies
                    ' types from the template, and any other type runs the plain insert.
                    If odbInfo.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.SQLServer Then
                        ' A master built from AMTSMODIFY_SQL.dat has no types: the Access templates' types are read
                        ' from the startup template, and only those the master lacks are added.
                        Dim oTemplate As New PriroZo.cDatabase With {.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.Access, .MDBPath = Application.StartupPath & "\Database\Master Feedbank_StartupData.jalnenex_mfb", .DatabasePassword = gsMasterFeedbankPassword}
                        oTemplate.OpenConnection()
                        ' The master's current types are loaded first so that each template type
                        ' can be tested against them.
                        odt = odbInfo.GetDataTableUsingDataReader("SELECT * FROM FeedType", "FeedType")
                        For Each oTypeRow As DataRow In oTemplate.GetDataTableUsingDataReader("SELECT * FROM FeedType", "FeedType").Rows
                            ' Only the first column of each template row is used, and a type
                            ' already in the master's FeedType column is skipped. For example,
                            ' with template types A, B and the calf type against a master holding
                            ' A, only B and the calf type are added.
                            If odt.Select("FeedType=" & moGlobalGen.QuotedString(oTypeRow(0), False)).Length = 0 Then odt.Rows.Add(oTypeRow(0))
                        Next
                        oTemplate.CloseConnection()
                        ' Passes the whole FeedType table with its SELECT text; the rows read from
                        ' the master are unchanged, and the added rows are the new types.
                        odbInfo.Save_To_Database(odt, "SELECT * FROM FeedType")
                    Else
                        odbInfo.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sCommand)
                    End If
                    ' Both branches report through the master connection's ErrorMsg. The message
                    ' uses this step's own middle entry.
                    If odbInfo.ErrorMsg = "" Then
                        bReturnCode = True
                    Else
                        bReturnCode = False
                        sErrorMsg = odbInfo.ErrorMsg + vbCrLf + vbCrLf + GetLangString(816) + Space(1) + GetLangString(831) + Space(1) + GetLangString(818)
                    End If

                    If bReturnCode Then
                        'Update DBInfo
                        sCommand = "SELECT * FROM DBInfo"
                        ' From here the marker work matches the other steps, with AddFDTypeCalf as
                        ' the key.
                        odt = odbInfo.GetDataTableUsingDataReader(sCommand, "DBInfo")
                        If odt IsNot Nothing Then

                            'Need to update the DBDate if rows already exist
                            If odt.Rows.Count > 0 Then
                                orow = odt.Select("DBKey=" + moGlobalGen.QuotedString("DBDate", False))
                                If orow.Length > 0 Then
                                    sCurrDBDate = Now.Date
                                    orow(0)("DBValue") = sCurrDBDate
                                    orow = Nothing
                                End If
                            End If

                            'Insert new row for AddFDTypeCalf
                            nrow = odt.NewRow()
                            nrow("DBKey") = "AddFDTypeCalf"
                            nrow("DBValue") = "True"
                            odt.Rows.Add(nrow)
                            nrow = Nothing
                        End If

                        ' Only the changed DBInfo rows are saved, so the FeedType changes above
                        ' are not resent.
                        odbInfo.Save_To_Database(odt.GetChanges(), sCommand)

                        If odbInfo.ErrorMsg = "" Then
                            bReturnCode = True
                        Else
                            bReturnCode = False
                            sErrorMsg = odbInfo.ErrorMsg
                        End If
                    End If

                    odbInfo.CloseConnection()
                Else
                    ' The marker is already TRUE, so neither the insert nor the template copy runs
                    ' again.
                    bReturnCode = True
                    odbInfo.CloseConnection()
                End If
            Else
                bReturnCode = False
                sErrorMsg = odbInfo.ErrorMsg
            End If

            odbInfo = Nothing

        Catch ex As Exception
            bReturnCode = False
            moException.HandleException(ex)
        Finally
            AddNewFeedType = bReturnCode
        End Try
    End Function

    ''' <summary>
    ''' One-time step guarded by the DBInfo key DlJALNENEX_Source_ID. It copies an old source column
    ''' of Composite_Feeds_Data into JALNENEX_SourceID and then drops the old column.
    ''' </summary>
    Private Function AlterCompositeFeedsDataJALNENEX_Source_IDToJALNENEX_SourceID(ByRef sErrorMsg As String) As Boolean
        Dim bReturnCode As Boolean = False
        Dim sCommand As String = ""
        Dim sOldDBValue As String = ""
        Dim odt As DataTable = Nothing
        Dim oColNameDT As DataTable = Nothing
        Dim orow() As DataRow
        Dim nrow As DataRow
        Dim sCurrDBDate As String = ""
        Dim odbInfo As PriroZo.cDatabase
        Dim sColName As String = ""

        Try
            odbInfo = cInit.Database

            If odbInfo.OpenConnection() = True Then
                'DBValue for DlJALNENEX_Source_ID
                sCommand = "SELECT DBValue FROM DBInfo WHERE DBKey =" + moGlobalGen.QuotedString("DlJALNENEX_Source_ID", False)
                sOldDBValue = "" & odbInfo.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sCommand)

                'if NO value then UPDATE
                If UCase(sOldDBValue.Trim()) <> "TRUE" Then
                    ' The full table is read only so its column names can be inspected; its rows
                    ' are not used.
                    sCommand = "select * from Composite_Feeds_Data"
                    ' A copy still needs JALNENEX_SourceID to exist on Composite_Feeds_Data;
                    ' otherwise the update fails and the error message is returned.
                    oColNameDT = odbInfo.GetDataTableUsingDataReader(sCommand, "Tbl")

                    ' Checks the loaded schema for each old column name. If neither exists,
                    ' sColName stays empty.
                    If oColNameDT.Columns.Contains("JALNENEX_Source_ID") Then
                        sColName = "JALNENEX_Source_ID"
                    End If

                    ' This check comes second, so when both old columns exist Feed_JALNENEX_ID is
                    ' the one copied and dropped, and JALNENEX_Source_ID stays.
                    If oColNameDT.Columns.Contains("Feed_JALNENEX_ID") Then
                        sColName = "Feed_JALNENEX_ID"
                    End If

                    ' With no old column present, nothing is copied or dropped, yet the step still
                    ' succeeds and writes its marker, so the check is not repeated.
                    If sColName <> "" Then
                        ' Copies the old column into JALNENEX_SourceID on every row and replaces
                        ' any value already there. For example, a row whose Feed_JALNENEX_ID holds
                        ' X ends with JALNENEX_SourceID X.
                        sCommand = "UPDATE Composite_Feeds_Data SET JALNENEX_SourceID = " & sColName & ""
                        odbInfo.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sCommand)
                        If odbInfo.ErrorMsg = "" Then
                            bReturnCode = True
                        Else
                            bReturnCode = False
                            sErrorMsg = odbInfo.ErrorMsg + vbCrLf + vbCrLf + GetLangString(816) + Space(1) + GetLangString(822) + Space(1) + GetLangString(828)
                        End If

                        'Following is correct format for ALTER TABLE / DROP column
                        'ALTER TABLE table_name 
                        'DROP COLUMN column_name
                        If bReturnCode Then
                            ' The drop runs only after the copy succeeded, so the old values are
                            ' removed only once they are in the new column.
                            sCommand = "ALTER TABLE Composite_Feeds_Data DROP COLUMN " & sColName

                            odbInfo.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sCommand)
                            If odbInfo.ErrorMsg = "" Then
                                bReturnCode = True
                            Else
                                bReturnCode = False
                                ' This message puts the column name between two localized strings
                                ' instead of using the three-part pattern of the other failures.
                                sErrorMsg = odbInfo.ErrorMsg + vbCrLf + vbCrLf + GetLangString(829) _
                                                + Space(1) + sColName + GetLangString(830)
                            End If
                        End If
                    Else
                        ' No old column was found, which counts as success so the marker can still
                        ' be written.
                        bReturnCode = True
                    End If


                    ' A failed copy or drop leaves the marker unset. On the next run the copy is
                    ' repeated from the old column while it still exists.
                    If bReturnCode Then
                        'Update DBInfo
                        sCommand = "SELECT * FROM DBInfo"
                        odt = odbInfo.GetDataTableUsingDataReader(sCommand, "DBInfo")
                        If odt IsNot Nothing Then

                            'Need to update the DBDate if rows already exist
                            If odt.Rows.Count > 0 Then
                                orow = odt.Select("DBKey=" + moGlobalGen.QuotedString("DBDate", False))
                                If orow.Length > 0 Then
                                    sCurrDBDate = Now.Date
                                    orow(0)("DBValue") = sCurrDBDate
                                    orow = Nothing
                                End If
                            End If

                            'Insert new row for DlJALNENEX_Source_ID
                            nrow = odt.NewRow()
                            nrow("DBKey") = "DlJALNENEX_Source_ID"
                            nrow("DBValue") = "True"
                            odt.Rows.Add(nrow)
                            nrow = Nothing
                        End If

                        ' Saves only the DBDate edit and the DlJALNENEX_Source_ID row.
                        odbInfo.Save_To_Database(odt.GetChanges(), sCommand)

                        If odbInfo.ErrorMsg = "" Then
                            bReturnCode = True
                        Else
                            bReturnCode = False
                            sErrorMsg = odbInfo.ErrorMsg
                        End If
                    End If

                Else
                    ' The marker is already TRUE, so the column is not inspected again.
                    bReturnCode = True
                End If

                ' A single CloseConnection here serves both branches of the marker check.
                odbInfo.CloseConnection()
            Else
                bReturnCode = False
                sErrorMsg = odbInfo.ErrorMsg
            End If

            odbInfo = Nothing

        Catch ex As Exception
            bReturnCode = False
            moException.HandleException(ex)
        Finally
            AlterCompositeFeedsDataJALNENEX_Source_IDToJALNENEX_SourceID = bReturnCode
        End Try
    End Function

    ''' <summary>
    ''' Sets LANG_ID to ENG on every FeedbankReportFormat row, guarded by the DBInfo key LANGID.
    ''' That key stores True as a marker, not a language code.
    ''' </summary>
    Private Function UpdateDefaultLangIDInFeedbankReportFormat(ByRef sErrorMsg As String) As Boolean
        Dim bReturnCode As Boolean = False
        Dim sCommand As String = ""
        Dim sOldDBValue As String = ""
        Dim odt As DataTable = Nothing
        Dim orow() As DataRow
        Dim nrow As DataRow
        Dim sCurrDBDate As String = ""
        Dim odbInfo As PriroZo.cDatabase

        Try
            odbInfo = cInit.Database

            If odbInfo.OpenConnection() = True Then
                'DBValue for LANGID
                sCommand = "SELECT DBValue FROM DBInfo WHERE DBKey =" + moGlobalGen.QuotedString("LANGID", False)
                sOldDBValue = "" & odbInfo.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sCommand)

                'if NO value then UPDATE
                If UCase(sOldDBValue.Trim()) <> "TRUE" Then
                    ' There is no WHERE clause, so rows that already held another language are set
                    ' to ENG as well.
                    sCommand = "UPDATE FeedbankReportFormat SET LANG_ID = 'ENG'"
                    odbInfo.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sCommand)
                    If odbInfo.ErrorMsg = "" Then
                        bReturnCode = True
                    Else
                        bReturnCode = False
                        sErrorMsg = odbInfo.ErrorMsg + vbCrLf + vbCrLf + GetLangString(816) + Space(1) + GetLangString(856) + Space(1) + GetLangString(857)
                    End If

                    ' The marker is written only after the language update succeeded, so a failure
                    ' retries the update on the next call.
                    If bReturnCode Then
                        'Update DBInfo
                        sCommand = "SELECT * FROM DBInfo"
                        odt = odbInfo.GetDataTableUsingDataReader(sCommand, "DBInfo")
                        If odt IsNot Nothing Then

                            'Need to update the DBDate if rows already exist
                            If odt.Rows.Count > 0 Then
                                orow = odt.Select("DBKey=" + moGlobalGen.QuotedString("DBDate", False))
                                If orow.Length > 0 Then
                                    sCurrDBDate = Now.Date
                                    orow(0)("DBValue") = sCurrDBDate
                                    orow = Nothing
                                End If
                            End If

                            'Insert new row for LANGID
                            nrow = odt.NewRow()
                            nrow("DBKey") = "LANGID"
                            nrow("DBValue") = "True"
                            odt.Rows.Add(nrow)
                            nrow = Nothing
                        End If

                        ' Sends only the DBDate edit and the new LANGID row to the database.
                        odbInfo.Save_To_Database(odt.GetChanges(), sCommand)

                        If odbInfo.ErrorMsg = "" Then
                            bReturnCode = True
                        Else
                            bReturnCode = False
                            sErrorMsg = odbInfo.ErrorMsg
                        End If
                    End If

                    odbInfo.CloseConnection()
                Else
                    ' The marker is already TRUE, so report formats keep whatever language they
                    ' now have.
                    bReturnCode = True
                    odbInfo.CloseConnection()
                End If
            Else
                bReturnCode = False
                sErrorMsg = odbInfo.ErrorMsg
            End If
            odbInfo = Nothing
        Catch ex As Exception
            bReturnCode = False
            moException.HandleException(ex)
        Finally
            ' Returns the last result reached, which is False whenever an exception was caught.
            UpdateDefaultLangIDInFeedbankReportFormat = bReturnCode
        End Try
    End Function

End Module
