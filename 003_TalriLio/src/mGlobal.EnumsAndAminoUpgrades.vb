' Holds shared enumerations for report origin, menu-level user security, mapping targets and
' database security, plus three private one-time data upgrades. Each upgrade opens the shared
' database connection and reads a marker key from the DBInfo table. It runs its UPDATE only when
' that marker does not read TRUE. After a successful update it reloads DBInfo, stamps the DBDate
' row with today's date, appends marker rows set to True and saves only the changed rows, so later
' runs skip the work. Each upgrade returns True on success or when already applied, and fills
' sErrorMsg from the database object's ErrorMsg when a step reports failure.
Imports PriroZo.mCommonGlobals
Imports ZenroMex.mUtils
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Math
Imports Microsoft.Win32
Imports BRASATECExpSol.mExpSolMain
Imports BRASATECExpSol.mExpSolDB
Imports PriroZo.mExceptions
Imports LANRIVEX.cSFBMUtils
Imports LANRIVEX.mSFBMStdFunc
Imports LANRIVEX.mSFBMConstants
Imports ElsaNix
Imports PriroZo.mStringUtils

Partial Public Module mGlobal

    ''' <summary>
    ''' Values are 0 and 1, so an uninitialised Integer of 0 converts to FromMainMenu.
    ''' </summary>
    Public Enum ReportLocation
        FromMainMenu = 0
        FromCompositeMaintenance = 1
    End Enum

    ''' <summary>
    ''' Numbering starts at 1 and each member without a value takes the previous value plus one.
    ''' Menu_ProductTypes is fixed at 35 and Menu_FeedPasswords restarts the run at 11. The members
    ''' after it take 12 through 34, with Menu_RestoreCompanyFeedLibraryBackup ending at 34, so no
    ''' two members share a value.
    ''' </summary>
    Public Enum JALNENEXUserSecurity
        Menu_Settings = 1
        Menu_SeetingsandPref
        Menu_CompanyInfo
        Menu_ProgramSettings
        Menu_FeedbankSettings
        Menu_MillSettings
        Menu_ReportSettings
        Menu_SetComponentMapping
        Menu_Users
        Menu_Mills
        ''' <summary>
        ''' Placed at 35 so that the restart at Menu_FeedPasswords does not collide with it, because
        ''' the run from 11 stops at 34.
        ''' </summary>
        Menu_ProductTypes = 35
        Menu_FeedPasswords = 11
        Menu_Feedbank
        Menu_Masterfeedbank
        Menu_UpdateCompanyMasterFeedbank
        Menu_AddFeedsToMasterFeedbank
        Menu_ImportData
        Menu_ImportAnalysis
        Menu_SingleMillImportPriceCSv
        Menu_UserFeedbank
        Menu_CreateJALNENEXUserFeedbank
        Menu_CreateFeedList
        Menu_UpdateJALNENEXUserFeedbank
        Menu_EmailUserFeedbank
        Menu_Composites
        Menu_Reports
        Menu_CompositeAnalysisReport
        Menu_FeedbankReport
        Menu_UserLogReport
        Menu_UserLog
        Menu_ArchiveLog
        Menu_ClearLog
        Menu_Backup
        Menu_BackupCompanyFeedLibrary
        Menu_RestoreCompanyFeedLibraryBackup
    End Enum

    ''' <summary>
    ''' Explicit values 1 and 2, so 0 matches neither member.
    ''' </summary>
    Public Enum MappingFor
        ForXF1 = 1
        ForXML = 2
    End Enum

    ''' <summary>
    ''' The first security slot GetUserPermissions fills, and the permission id for no access.
    ''' </summary>
    Public Enum DBSecurity
        ''' <summary>
        ''' Both members carry 1, so the two names are interchangeable in any comparison or
        ''' conversion to Integer.
        ''' </summary>
        MODULE_SETUP_DATABUILD = 1
        USER_NONE = 1
    End Enum

    ''' <summary>
    ''' Zeroes DHA and then EPA in Feeds_Data_3 for each feed whose matching Feeds_Data_1 row (same
    ''' Mill_ID, SourceID and Name) has TFA_EE of 0 or EE of 0, or whose own value is already 0. It
    ''' runs only when neither '2DHA Updated 0' nor '2EPA Updated 0' reads TRUE in DBInfo, and
    ''' otherwise returns True without changes. The EPA step runs only after DHA succeeded, and the
    ''' markers are written only after both succeed.
    ''' </summary>
    Private Function UpdateDHAAndEPAValuesToPerTFA0(ByRef sErrorMsg As String) As Boolean
        Dim blnSuccess As Boolean = False
        Dim sSQL As String = ""
        Dim sDHAAndEPAUpdatedValue As String = ""
        Dim sDHAAndEPAUpdatedValue2 As String = ""
        Dim odt As DataTable = Nothing
        Dim odr() As DataRow
        Dim odrNew As DataRow
        Dim sReturnValue As String = ""

        Try
            With LanriVex.cInit.Database
                If .OpenConnection Then
                    sSQL = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("2DHA Updated 0", False)
                    ' Prefixing with an empty string turns a null or DBNull scalar into an empty
                    ' string, so the Trim and UCase calls below work when the key row is absent.
                    sDHAAndEPAUpdatedValue = "" & .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSQL)

                    sSQL = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("2EPA Updated 0", False)
                    sDHAAndEPAUpdatedValue2 = "" & .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSQL)

                    ' The test ignores case and surrounding spaces, so 'true' or ' True ' counts
                    ' as already applied. Both tests must hold, so a database with only one of the
                    ' two markers set skips both updates.
                    If UCase(sDHAAndEPAUpdatedValue.Trim) <> "TRUE" And UCase(sDHAAndEPAUpdatedValue2.Trim) <> "TRUE" Then

                        '''''''''''''''''''''''''''''''''''''''''''
                        ' Per TFA 0 DHA'
                        '''''''''''''''''''''''''''''''''''''''''''
                        If LanriVex.cInit.Database.DatabaseType = DataSourceType.Access Then
                            ' Access accepts UPDATE with an INNER JOIN, so the join on the three
                            ' key columns limits the change to feeds present in both tables.
                            sSQL = "UPDATE Feeds_Data_3 INNER JOIN Feeds_Data_1 " & _
                                  " ON (Feeds_Data_3.Mill_ID = Feeds_Data_1.Mill_ID)" & _
                                 " AND (Feeds_Data_3.SourceID = Feeds_Data_1.SourceID)" & _
                                 " AND (Feeds_Data_3.Name = Feeds_Data_1.Name) " & _
                                 " SET Feeds_Data_3.DHA = 0" & _
                                 " WHERE (Feeds_Data_1.TFA_EE = 0 OR Feeds_Data_3.DHA = 0 OR Feeds_Data_1.EE = 0)"

                        ElseIf LanriVex.cInit.Database.DatabaseType = DataSourceType.SQLServer Then
                            ' SQL Server reaches the same rows through a correlated EXISTS on the
                            ' same three columns and the same zero tests.
                            sSQL = "UPDATE Feeds_Data_3 SET Feeds_Data_3.DHA = 0 WHERE EXISTS (select 0  from  Feeds_Data_1 where(Feeds_Data_3.Mill_ID = Feeds_Data_1.Mill_ID)" & _
                                " And (Feeds_Data_3.SourceID = Feeds_Data_1.SourceID)" & _
                                 " AND (Feeds_Data_3.Name = Feeds_Data_1.Name)" & _
                                 " and (Feeds_Data_1.TFA_EE = 0 OR Feeds_Data_3.DHA = 0 OR Feeds_Data_1.EE = 0)) "
                        End If

                        ' The database wrapper reports failure through ErrorMsg, so success here
                        ' is judged by an empty ErrorMsg after each call.
                        .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                        If .ErrorMsg = "" Then
                            blnSuccess = True
                        Else
                            blnSuccess = False
                            sErrorMsg = .ErrorMsg
                            sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & GetLangString("Error occured while updating DHA values 0 ")
                        End If

                        '''''''''''''''''''''''''''''''''''''''''''
                        ' Per TFA 0 EPA'
                        '''''''''''''''''''''''''''''''''''''''''''
                        If blnSuccess Then
                            If LanriVex.cInit.Database.DatabaseType = DataSourceType.Access Then
                                sSQL = "UPDATE Feeds_Data_3 INNER JOIN Feeds_Data_1 " & _
                                       " ON (Feeds_Data_3.Mill_ID = Feeds_Data_1.Mill_ID)" & _
                                      " AND (Feeds_Data_3.SourceID = Feeds_Data_1.SourceID)" & _
                                      " AND (Feeds_Data_3.Name = Feeds_Data_1.Name)" & _
                                      " SET Feeds_Data_3.EPA = 0" & _
                                      " WHERE (Feeds_Data_1.TFA_EE = 0 OR Feeds_Data_3.EPA = 0 OR Feeds_Data_1.EE = 0)"
                            ElseIf LanriVex.cInit.Database.DatabaseType = DataSourceType.SQLServer Then
                                ' EPA uses the same row match as DHA but tests EPA itself in place
                                ' of DHA.
                                sSQL = "UPDATE Feeds_Data_3 SET Feeds_Data_3.EPA = 0 WHERE EXISTS (select 0  from  Feeds_Data_1 " & _
                                                    " where(Feeds_Data_3.Mill_ID = Feeds_Data_1.Mill_ID)" & _
                                                    " And (Feeds_Data_3.SourceID = Feeds_Data_1.SourceID)" & _
                                                    " AND (Feeds_Data_3.Name = Feeds_Data_1.Name)" & _
                                                    " and (Feeds_Data_1.TFA_EE = 0 OR Feeds_Data_3.EPA = 0 OR Feeds_Data_1.EE = 0)) "
                            End If

                            ' A failure here leaves the DHA change already applied while no marker
                            ' is written, so a later call runs both updates again.
                            .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                            If .ErrorMsg = "" Then
                                blnSuccess = True
                            Else
                                blnSuccess = False
                                sErrorMsg = .ErrorMsg
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & GetLangString("Error occured while updating EPA values 0 ")
                            End If
                        End If

                        If blnSuccess Then
                            ' DBInfo is reloaded in full so the DBDate row can be edited in memory
                            ' and the new marker rows appended to the same table.
                            sSQL = "SELECT * FROM DBInfo"

                            odt = .GetDataTableUsingDataReader(sSQL, "DBInfo")

                            If Not odt Is Nothing Then
                                If odt.Rows.Count > 0 Then
                                    ' Select takes the quoted key as a DataTable filter
                                    ' expression. When no DBDate row exists, the date stamp is
                                    ' skipped but the markers are still added.
                                    odr = odt.Select("DBKey=" & moGlobalGen.QuotedString("DBDate", False))
                                    If odr.Length > 0 Then
                                        ' Now.Date drops the time part, and assigning it to a
                                        ' String stores the date as text, which is then written
                                        ' into DBValue.
                                        sReturnValue = Now.Date
                                        odr(0)("DBValue") = sReturnValue
                                        odr = Nothing
                                    End If
                                End If

                                'Add new key 2DHA Updated 0 and 2EPA Updated 0 
                                odrNew = odt.NewRow
                                ' Both markers store the text True, which the check near the top
                                ' reads back without regard to case to skip this upgrade on later
                                ' runs.
                                odrNew("DBKey") = "2DHA Updated 0"
                                odrNew("DBValue") = "True"
                                odt.Rows.Add(odrNew)
                                odrNew = Nothing

                                odrNew = odt.NewRow
                                odrNew("DBKey") = "2EPA Updated 0"
                                odrNew("DBValue") = "True"
                                odt.Rows.Add(odrNew)
                                odrNew = Nothing
                            End If

                            ' GetChanges passes only the modified DBDate row and the added marker
                            ' rows, so untouched DBInfo rows are not resent. The SELECT text that
                            ' loaded the table is passed along with them.
                            .Save_To_Database(odt.GetChanges, sSQL)
                            If .ErrorMsg = "" Then
                                blnSuccess = True
                            Else
                                blnSuccess = False
                                sErrorMsg = .ErrorMsg
                            End If
                        End If
                        ' Closing here covers both the success and the failure outcomes of the
                        ' update branch.
                        .CloseConnection()
                    Else
                        ' A marker that is already set means the work was done earlier, which
                        ' counts as success.
                        blnSuccess = True
                        .CloseConnection()
                    End If
                Else
                    ' When the connection cannot open, the database object's ErrorMsg is handed
                    ' back to the caller.
                    blnSuccess = False
                    sErrorMsg = .ErrorMsg
                End If
            End With
        Catch ex As Exception
            ' An exception goes to the shared handler and leaves sErrorMsg unchanged, so the
            ' caller sees only the False result.
            blnSuccess = False
            moException.HandleException(ex)
        Finally
            ' Assigning the function name in Finally sets the return value on every path,
            ' including after a caught exception.
            UpdateDHAAndEPAValuesToPerTFA0 = blnSuccess
        End Try
    End Function

    ''' <summary>
    ''' Sets Leucine, IsoLeucine and Valine to 0 on every row of Feeds_Data_2, because the UPDATE
    ''' has no WHERE clause. It runs once, guarded by the DBInfo key '0ToLeuciIsoVali', then writes
    ''' that key as True and restamps DBDate. It follows the same open, check, update, save and
    ''' close sequence as the DHA and EPA step.
    ''' </summary>
    Private Function Update0ToLeucineIsoValine(ByRef sErrorMsg As String) As Boolean
        Dim blnSuccess As Boolean = False
        Dim sSQL As String = ""
        Dim sLeucineIsoVali0 As String = ""
        Dim odt As DataTable = Nothing
        Dim odr() As DataRow
        Dim odrNew As DataRow
        Dim sReturnValue As String = ""

        Try
            With LanriVex.cInit.Database
                If .OpenConnection Then
                    sSQL = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("0ToLeuciIsoVali", False)
                    sLeucineIsoVali0 = "" & .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSQL)

                    ' Any value other than TRUE, including the empty string produced for a missing
                    ' key, lets the reset run.
                    If UCase(sLeucineIsoVali0.Trim) <> "TRUE" Then
                        sSQL = "UPDATE Feeds_Data_2 SET Leucine= 0,IsoLeucine=0,Valine=0"

                        .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                        If .ErrorMsg = "" Then
                            blnSuccess = True
                        Else
                            blnSuccess = False
                            sErrorMsg = .ErrorMsg
                            sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & GetLangString("Error occured while updating LeucineIsoValine values in Feeds_Data_2 table")
                        End If

                        If blnSuccess Then
                            sSQL = "SELECT * FROM DBInfo"

                            odt = .GetDataTableUsingDataReader(sSQL, "DBInfo")

                            If Not odt Is Nothing Then
                                If odt.Rows.Count > 0 Then
                                    odr = odt.Select("DBKey=" & moGlobalGen.QuotedString("DBDate", False))
                                    If odr.Length > 0 Then
                                        sReturnValue = Now.Date
                                        odr(0)("DBValue") = sReturnValue
                                        odr = Nothing
                                    End If
                                End If

                                'Add new key 0ToLeuciIsoVali
                                odrNew = odt.NewRow
                                ' For example, a DBInfo holding DBDate and 2DHA Updated 0 ends up
                                ' with DBDate changed to today and a third row 0ToLeuciIsoVali =
                                ' True. Only those two rows are saved.
                                odrNew("DBKey") = "0ToLeuciIsoVali"
                                odrNew("DBValue") = "True"
                                odt.Rows.Add(odrNew)
                                odrNew = Nothing
                            End If

                            ' If the save fails, the column reset above has already run but the
                            ' marker is not stored, so the next call repeats the reset.
                            .Save_To_Database(odt.GetChanges, sSQL)
                            If .ErrorMsg = "" Then
                                blnSuccess = True
                            Else
                                blnSuccess = False
                                sErrorMsg = .ErrorMsg
                            End If
                        End If
                        .CloseConnection()
                    Else
                        blnSuccess = True
                        .CloseConnection()
                    End If
                Else
                    blnSuccess = False
                    sErrorMsg = .ErrorMsg
                End If
            End With
        Catch ex As Exception
            blnSuccess = False
            moException.HandleException(ex)
        Finally
            Update0ToLeucineIsoValine = blnSuccess
        End Try
    End Function

    ''' <summary>
    ''' This is a one-time step. It resets default amounts and optimizer limits in Default_Jalnenex
    ''' to 0, then stamps DBDate and adds the key "SGDefaultValues". It follows the same flag, date
    ''' and error rules as the other steps.
    ''' </summary>
    Private Function UpdateDefaultAmountsForFeeds(ByRef sErrorMsg As String) As Boolean
        Dim blnSuccess As Boolean = False
        Dim sSQL As String = ""
        Dim sSGDefaultValue As String = ""
        Dim odt As DataTable = Nothing
        Dim odr() As DataRow
        Dim odrNew As DataRow
        Dim sReturnValue As String = ""

        Try
            With LanriVex.cInit.Database
                If .OpenConnection Then
                    sSQL = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("SGDefaultValues", False)
                    sSGDefaultValue = "" & .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSQL)

                    If UCase(sSGDefaultValue.Trim) <> "TRUE" Then
                        '''''''''''''''''''''''''''''''''''''''''''
                        'Reset default amounts and optimizer limits to 0
                        '''''''''''''''''''''''''''''''''''''''''''
                        sSQL = " UPDATE Default_Jalnenex SET " & _
                               " LS_DefaultAmt = 0, LG_DefaultAmt = 0, DS_DefaultAmt = 0," & _
                               " DG_DefaultAmt = 0, GS_DefaultAmt = 0, GG_DefaultAmt = 0," & _
                               " LS_Opt_Min = 0, LS_Opt_Max= 0, LS_Opt_SafeMin = 0, LS_Opt_SafeMax = 0, " & _
                               " LG_Opt_Min = 0, LG_Opt_Max= 0, LG_Opt_SafeMin = 0, LG_Opt_SafeMax = 0, " & _
                               " DS_Opt_Min = 0, DS_Opt_Max= 0, DS_Opt_SafeMin = 0, DS_Opt_SafeMax = 0, " & _
                               " DG_Opt_Min = 0, DG_Opt_Max= 0, DG_Opt_SafeMin = 0, DG_Opt_SafeMax = 0, " & _
                               " GS_Opt_Min = 0, GS_Opt_Max= 0, GS_Opt_SafeMin = 0, GS_Opt_SafeMax = 0, " & _
                               " GG_Opt_Min = 0, GG_Opt_Max= 0, GG_Opt_SafeMin = 0, GG_Opt_SafeMax = 0"
                        ' The columns form six prefixed groups (LS, LG, DS, DG, GS, GG), each with
                        ' one default amount and four optimizer limits, for 30 columns in all.
                        ' With no WHERE clause, every row of Default_Jalnenex is reset.
                        .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                        If .ErrorMsg = "" Then
                            blnSuccess = True
                        Else
                            blnSuccess = False
                            sErrorMsg = .ErrorMsg
                            ' The appended text is built from two localized lookups joined by a
                            ' single space.
                            sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & GetLangString(816) & Space(1) & GetLangString("updating Default amounts for feeds.")
                        End If

                        If blnSuccess Then
                            sSQL = "SELECT * FROM DBInfo"

                            odt = .GetDataTableUsingDataReader(sSQL, "DBInfo")

                            If Not odt Is Nothing Then
                                If odt.Rows.Count > 0 Then
                                    odr = odt.Select("DBKey=" & moGlobalGen.QuotedString("DBDate", False))
                                    If odr.Length > 0 Then
                                        sReturnValue = Now.Date
                                        odr(0)("DBValue") = sReturnValue
                                        odr = Nothing
                                    End If
                                End If

                                'Add new key SGDefaultValues
                                odrNew = odt.NewRow
                                odrNew("DBKey") = "SGDefaultValues"
                                odrNew("DBValue") = "True"
                                odt.Rows.Add(odrNew)
                                odrNew = Nothing
                            End If

                            ' Same save rule as the other steps: only the DBDate row and the new
                            ' SGDefaultValues row reach the database.
                            .Save_To_Database(odt.GetChanges, sSQL)
                            If .ErrorMsg = "" Then
                                blnSuccess = True
                            Else
                                blnSuccess = False
                                sErrorMsg = .ErrorMsg
                            End If
                        End If
                        .CloseConnection()
                    Else
                        blnSuccess = True
                        .CloseConnection()
                    End If
                Else
                    blnSuccess = False
                    sErrorMsg = .ErrorMsg
                End If
            End With
        Catch ex As Exception
            blnSuccess = False
            moException.HandleException(ex)
        Finally
            UpdateDefaultAmountsForFeeds = blnSuccess
        End Try
    End Function

End Module
