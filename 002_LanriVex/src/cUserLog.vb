' Keeps a user session's activity log in the UserLog table, and reads, clears or archives logged
' rows. The constructor prepares a detached row holding the current user and login time.
' AddChangedFileToLog puts one row per distinct changed file into moLogFileDetail, and SaveToLog
' numbers those rows, stamps them with a logout time and writes them out. GetLogDetails and
' GetArchiveLogDetails load a filtered query into that same moLogFileDetail, so it holds whichever
' set was loaded or built last; they then regroup the rows into sessions that the indexed
' properties read. Set the date range, user table and ClearLogType before calling the query, clear
' or archive methods, because BuildWhereClause and ClearLog read them at call time.
Imports System.Collections.ObjectModel
Public Class cUserLog

    Private moException As PriroZo.cException = Nothing
    Private moGlobalGen As PriroZo.cGlobalGen = Nothing

#Region " Constants "
    Private Const ms_Table_UserLog As String = "UserLog"
    Private Const ms_Table_UserLogArchived As String = "UserLogArchived"

    Private Const ms_Field_user_log_id As String = "user_log_id"
    Private Const ms_Field_user_id As String = "user_id"
    Private Const ms_Field_user_login_time As String = "user_login_time"
    Private Const ms_Field_user_logout_time As String = "user_logout_time"
    Private Const ms_Field_user_log_filechanged As String = "user_log_filechanged"

#End Region

#Region "Properties"

    ''' <summary>
    ''' Lower bound on user_login_time. Leaving it at the default Date value means no lower bound in
    ''' BuildWhereClause.
    ''' </summary>
    Public WriteOnly Property FromDateToGetLogDetails() As Date
        Set(ByVal value As Date)
            mdtFromDate = value
        End Set
    End Property

    ''' <summary>
    ''' Upper bound on user_login_time. The whole day is included, because BuildWhereClause appends
    ''' 23:59:59. The default Date value means no upper bound.
    ''' </summary>
    Public WriteOnly Property ToDateToGetLogDetails() As Date
        Set(ByVal value As Date)
            mdtToDate = value
        End Set
    End Property

    ''' <summary>
    ''' Chooses which table or tables ClearLog deletes from. Set it before calling ClearLog: with
    ''' the unset value 0, none of ClearLog's branches builds a statement.
    ''' </summary>
    Public WriteOnly Property ClearLogType() As ClearLogTypeEnum
        Set(ByVal value As ClearLogTypeEnum)
            muClearLogType = value

        End Set
    End Property

    ''' <summary>
    ''' The index is a session position in mColLogDetails, from 0 to NoOfLogDetails - 1. An index
    ''' outside that range gives an empty string instead of an error.
    ''' </summary>
    Default Public ReadOnly Property UserID(ByVal iIndex As Integer) As String
        Get
            Dim sUserID As String = ""

            If VerifyIndex(iIndex) Then
                sUserID = mColLogDetails(iIndex).sUserID
            End If

            UserID = sUserID
        End Get
    End Property

    ''' <summary>
    ''' Returns the default Date value when the index is out of range.
    ''' </summary>
    Public ReadOnly Property LogInTime(ByVal iIndex As Integer) As Date
        Get
            Dim dLoginTime As Date

            If VerifyIndex(iIndex) Then
                dLoginTime = mColLogDetails(iIndex).dtLogInTime
            End If

            LogInTime = dLoginTime
        End Get
    End Property

    Public ReadOnly Property LogOutTime(ByVal iIndex As Integer) As Date
        Get
            Dim dLogoutTime As Date

            If VerifyIndex(iIndex) Then
                dLogoutTime = mColLogDetails(iIndex).dtLogOutTime
            End If

            LogOutTime = dLogoutTime
        End Get
    End Property

    ''' <summary>
    ''' Only the session index is checked here. The caller must keep iFileIndex between 0 and
    ''' NoOfFilesChanged(iIndex) - 1.
    ''' </summary>
    Public ReadOnly Property ChangedFileName(ByVal iIndex As Integer, ByVal iFileIndex As Integer) As String
        Get
            Dim sReturnVal As String = ""

            If VerifyIndex(iIndex) Then
                sReturnVal = "" & mColLogDetails(iIndex).oChanedFiles(iFileIndex).sFileName
            End If

            ChangedFileName = sReturnVal
        End Get
    End Property

    ''' <summary>
    ''' Returns 0 when the session index is out of range.
    ''' </summary>
    Public ReadOnly Property NoOfFilesChanged(ByVal iIndex As Integer) As Integer
        Get
            Dim iNoOfChangedFiles As Integer

            If VerifyIndex(iIndex) Then
                iNoOfChangedFiles = mColLogDetails(iIndex).oChanedFiles.Count
            End If

            NoOfFilesChanged = iNoOfChangedFiles
        End Get
    End Property

    ''' <summary>
    ''' Counts the sessions built by the last successful GetLogDetails or GetArchiveLogDetails.
    ''' </summary>
    Public ReadOnly Property NoOfLogDetails() As Integer
        Get
            Return mColLogDetails.Count

        End Get

    End Property
    ''' <summary>
    ''' Holds the language text of the last failure. A later successful call does not clear it.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return msErrorMessage
        End Get
    End Property

    ''' <summary>
    ''' Rows are read from a "UserID" column. A table that is Nothing or has no rows leaves the user
    ''' filter out, so all users are returned.
    ''' </summary>
    Public WriteOnly Property UsersToGetLog() As DataTable
        Set(ByVal value As DataTable)
            moUsersToGetLogDetails = value
        End Set
    End Property


#End Region

#Region "Variables"
    ''' <summary>
    ''' One session: consecutive query rows that share a user and a login time to the second, with
    ''' one changed-file entry per row.
    ''' </summary>
    Private Structure UserLogDetails
        Dim iLogIndex As Integer
        Dim sUserID As String
        Dim dtLogInTime As Date
        Dim dtLogOutTime As Date
        ''' <summary>
        ''' This is a reference-type collection, so copies of the structure returned by
        ''' mColLogDetails.Item still add to the stored list.
        ''' </summary>
        Dim oChanedFiles As Collection(Of FilesChangedDetails)
    End Structure

    Private Structure FilesChangedDetails
        Dim iFileIndex As Integer
        Dim sFileName As String
    End Structure

    Private mdtFromDate As Date
    Private mdtToDate As Date
    Private muClearLogType As ClearLogTypeEnum
    Private mColLogDetails As Collection(Of UserLogDetails)
    Private msErrorMessage As String = ""
    Private moLogFileDetail As DataTable = Nothing
    ''' <summary>
    ''' True once moFirstRow sits in moLogFileDetail, so that neither AddChangedFileToLog nor
    ''' SaveToLog adds it twice.
    ''' </summary>
    Private mbFirstRowAdded As Boolean = False
    ''' <summary>
    ''' Detached row from the constructor. Its login time is copied into every later file row, which
    ''' keeps all rows of the session grouped together.
    ''' </summary>
    Private moFirstRow As DataRow = Nothing
    Private moUsersToGetLogDetails As DataTable

#End Region

#Region "Methods"
#Region "Function/Subroutine"
    ''' <summary>
    ''' Writes the pending session rows. If no file was recorded, moFirstRow is added with an empty
    ''' file name, so the login is still logged. Returns False when the table is Nothing, when the
    ''' connection fails or when there are no changes to save.
    ''' </summary>
    Public Function SaveToLog() As Boolean
        Dim bRetVal As Boolean = False
        Dim sSQL As String = ""
        Dim oChanges As DataTable = Nothing
        Dim iCurID As Integer = 0
        Dim bConOpen As Boolean = False

        Try

            If moLogFileDetail IsNot Nothing Then
                If Not mbFirstRowAdded Then
                    moFirstRow.Item(ms_Field_user_logout_time) = Now
                    moFirstRow.Item(ms_Field_user_log_filechanged) = ""
                    ' This ID is provisional; the loop below renumbers every row.
                    moFirstRow.Item(ms_Field_user_log_id) = GetMaxID(ms_Table_UserLog)
                    moLogFileDetail.Rows.Add(moFirstRow)
                    mbFirstRowAdded = True
                End If
                If cInit.Database.OpenConnection() = True Then
                    bConOpen = True
                    ' GetMaxID returns MAX + 1, so one is subtracted here and the loop adds it
                    ' back. For example, with MAX 41 the start is 41, and three rows get 42, 43
                    ' and 44.
                    iCurID = GetMaxID(ms_Table_UserLog) - 1
                    For Each oDataRow As DataRow In moLogFileDetail.Rows
                        oDataRow.Item(ms_Field_user_log_id) = iCurID + 1
                        ' Every row gets the same logout time and the current user, whatever was
                        ' stored when the row was added.
                        oDataRow.Item(ms_Field_user_logout_time) = Now
                        oDataRow.Item(ms_Field_user_id) = cInit.CurrentLoggedInUser
                        iCurID = iCurID + 1
                    Next
                    ' GetChanges takes only added or modified rows. Nothing means nothing to save,
                    ' and bRetVal then stays False.
                    oChanges = moLogFileDetail.GetChanges
                    If oChanges IsNot Nothing Then
                        cInit.Database.Save_To_Database(oChanges, "SELECT * FROM UserLog")
                        If cInit.Database.ErrorMsg = "" Then
                            bRetVal = True
                        Else
                            msErrorMessage = GetLangString(162)
                            bRetVal = False
                        End If
                    End If
                    ' AcceptChanges runs only when the save succeeded.
                    If bRetVal Then moLogFileDetail.AcceptChanges()
                    cInit.Database.CloseConnection()
                    bConOpen = False

                End If

            End If

        Catch ex As Exception
            bRetVal = False
            msErrorMessage = GetLangString(162)
            moException.HandleException(ex)
        Finally
            If bConOpen = True Then
                cInit.Database.CloseConnection()
                bConOpen = False
            End If
            SaveToLog = bRetVal


        End Try

    End Function
    ''' <summary>
    ''' Replaces moLogFileDetail with the filtered UserLog rows and rebuilds the session list from
    ''' them. The descending order by login time keeps the rows of one session next to each other,
    ''' which AssignDataToStructure relies on.
    ''' </summary>
    Public Function GetLogDetails() As Boolean
        Dim bRetVal As Boolean = False
        Dim sSQL As String = ""
        Dim bConOpen As Boolean = False
        Dim sWhereClause As String = ""

        Try
            sSQL = "SELECT * FROM UserLog"

            sWhereClause = BuildWhereClause()
            sSQL = sSQL & sWhereClause
            sSQL = sSQL & " ORDER BY user_login_time DESC"
            If cInit.Database.OpenConnection() = True Then
                bConOpen = True
                moLogFileDetail = cInit.Database.GetDataTableUsingDataReader(sSQL, ms_Table_UserLog)
                If moLogFileDetail IsNot Nothing Then
                    bRetVal = AssignDataToStructure()
                End If
                cInit.Database.CloseConnection()
                bConOpen = False
            End If

        Catch ex As Exception
            msErrorMessage = GetLangString(163)
            bRetVal = False
            moException.HandleException(ex)
        Finally
            If bConOpen = True Then
                cInit.Database.CloseConnection()
                bConOpen = False
            End If
            GetLogDetails = bRetVal
        End Try
    End Function
    ''' <summary>
    ''' Same as GetLogDetails, but reads UserLogArchived.
    ''' </summary>
    Public Function GetArchiveLogDetails() As Boolean
        Dim bRetVal As Boolean = False
        Dim sSQL As String = ""
        Dim bConOpen As Boolean = False
        Dim sWhereClause As String = ""

        Try
            sSQL = "SELECT * FROM UserLogArchived"

            sWhereClause = BuildWhereClause()
            sSQL = sSQL & sWhereClause
            sSQL = sSQL & " ORDER BY user_login_time DESC"
            If cInit.Database.OpenConnection() = True Then
                bConOpen = True
                ' The result table is named UserLog even though the rows come from the archive.
                moLogFileDetail = cInit.Database.GetDataTableUsingDataReader(sSQL, ms_Table_UserLog)
                If moLogFileDetail IsNot Nothing Then
                    bRetVal = AssignDataToStructure()
                End If
                cInit.Database.CloseConnection()
                bConOpen = False
            End If

        Catch ex As Exception
            msErrorMessage = GetLangString(163)
            bRetVal = False
            moException.HandleException(ex)
        Finally
            If bConOpen = True Then
                cInit.Database.CloseConnection()
                bConOpen = False
            End If
            GetArchiveLogDetails = bRetVal
        End Try
    End Function

    ''' <summary>
    ''' Deletes the rows that match the current filter from the table or tables chosen by
    ''' ClearLogType. For FromBoth the two deletes run one after another on the same connection, and
    ''' ErrorMsg is checked once after both.
    ''' </summary>
    Public Function ClearLog() As Boolean
        Dim bRetVal As Boolean = False
        Dim sWhereClause As String = ""
        Dim sSQL As String = ""
        Dim sSQLArch As String = ""
        Dim bConOpen As Boolean = False
        Try
            ' The status text shown here is cleared in Finally whatever the outcome.
            RaiseEvent DisplayStatus(GetLangString(205))
            sWhereClause = BuildWhereClause()

            If muClearLogType = ClearLogTypeEnum.FromCurrentLog Then
                sSQL = "DELETE FROM UserLog " & sWhereClause
            ElseIf muClearLogType = ClearLogTypeEnum.FromArchievedLog Then
                sSQL = "DELETE FROM UserLogArchived " & sWhereClause
            ElseIf muClearLogType = ClearLogTypeEnum.FromBoth Then
                sSQL = "DELETE FROM UserLog " & sWhereClause
                sSQLArch = "DELETE FROM UserLogArchived " & sWhereClause
            End If

            With cInit.Database
                If .OpenConnection() Then
                    bConOpen = True
                    .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                    If muClearLogType = ClearLogTypeEnum.FromBoth Then
                        .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQLArch)
                    End If
                    If .ErrorMsg = "" Then
                        bRetVal = True
                    Else
                        msErrorMessage = GetLangString(164)
                    End If
                End If

            End With

        Catch ex As Exception
            msErrorMessage = GetLangString(163)
            bRetVal = False
            moException.HandleException(ex)
        Finally
            If bConOpen = True Then
                cInit.Database.CloseConnection()
                bConOpen = False
            End If
            ClearLog = bRetVal
            RaiseEvent DisplayStatus("")
        End Try

    End Function

    ''' <summary>
    ''' Moves the matching current-log rows into UserLogArchived one row at a time. GetLogDetails
    ''' runs first, so it also replaces moLogFileDetail and the session list. Each row gets its own
    ''' transaction: save the archive copy, then delete the original by its ID, then commit, or roll
    ''' back if either step failed. For example, with three rows where the second fails, the first
    ''' and third are moved and the method returns False.
    ''' </summary>
    Public Function ArchieveLog() As Boolean
        Dim bRetVal As Boolean = False
        Dim sWhereClause As String = ""
        Dim sSQL As String = ""
        Dim bConOpen As Boolean = False
        Dim bTransOpen As Boolean = False
        Dim bRowFailed As Boolean = False
        Dim oLogArchDT As DataTable = Nothing
        Dim oNewLogArchDR As DataRow = Nothing
        Dim oChanges As DataTable = Nothing
        Try


            sWhereClause = BuildWhereClause()

            If GetLogDetails() Then
                ' Clone copies only the columns, giving an empty table with the UserLog schema to
                ' collect the archive rows in.
                oLogArchDT = moLogFileDetail.Clone

            End If
            If moLogFileDetail.Rows.Count > 0 Then

                With cInit.Database
                    If .OpenConnection() Then
                        bConOpen = True

                        For Each oDR As DataRow In moLogFileDetail.Rows
                            RaiseEvent DisplayStatus(GetLangString(206))
                            oNewLogArchDR = oLogArchDT.NewRow()
                            ' Setting ItemArray on the new row copies every column, including the
                            ' old user_log_id, which the next line replaces.
                            oNewLogArchDR.ItemArray = oDR.ItemArray 'It makes row dirty here
                            'After clearing the log it automatically creates new primary id for my currently logged out message
                            oNewLogArchDR.Item(ms_Field_user_log_id) = GetMaxID(ms_Table_UserLogArchived)
                            oLogArchDT.Rows.Add(oNewLogArchDR)

                            .BeginTrans()
                            bTransOpen = True
                            ' Reset so that each row's commit decision rests on that row alone.
                            bRetVal = False
                            oChanges = oLogArchDT.GetChanges
                            If oChanges IsNot Nothing Then
                                .Save_To_Database(oChanges, "SELECT * FROM UserLogArchived")
                                If .ErrorMsg = "" Then
                                    sSQL = "DELETE FROM UserLog WHERE user_log_id = " & moGlobalGen.CInt1("" & oDR.Item(ms_Field_user_log_id))
                                    .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                                    If .ErrorMsg = "" Then
                                        bRetVal = True
                                    Else
                                        msErrorMessage = GetLangString(165)
                                        bRetVal = False
                                    End If
                                End If

                            End If

                            If bRetVal Then
                                .CommitTrans()
                            Else
                                .RollbackTrans()
                                bRowFailed = True
                            End If
                            bTransOpen = False

                            ' Accepts after each row, so the next GetChanges holds only the next
                            ' new row. A rolled-back row is accepted as well and is not tried
                            ' again.
                            oLogArchDT.AcceptChanges()

                        Next oDR
                        ' A row that failed makes the whole archive report failure.
                        If bRowFailed Then bRetVal = False

                        .CloseConnection()
                        bConOpen = False
                    End If
                End With

            Else
                ' No matching rows gives this message, and the method returns False.
                msErrorMessage = GetLangString(166)

            End If

        Catch ex As Exception
            msErrorMessage = GetLangString(165)
            bRetVal = False
            moException.HandleException(ex)
        Finally
            ' After an exception the Catch has already set bRetVal to False, so a transaction left
            ' open here is rolled back.
            If bConOpen = True Then
                If bTransOpen Then
                    If bRetVal Then
                        cInit.Database.CommitTrans()
                    Else
                        cInit.Database.RollbackTrans()
                    End If
                    bTransOpen = False
                End If
                cInit.Database.CloseConnection()
                bConOpen = False
            End If
            RaiseEvent DisplayStatus("")

            ArchieveLog = bRetVal


        End Try
    End Function

    ''' <summary>
    ''' Records a changed file for the current session. The first call fills moFirstRow and adds it.
    ''' Later calls add a new row carrying the session's login time, but only when no row already
    ''' names that file, so a file saved many times appears once. IDs set here are provisional and
    ''' are renumbered by SaveToLog.
    ''' </summary>
    Friend Function AddChangedFileToLog(ByVal sChangedFileName As String) As Boolean
        Dim bRetVal As Boolean = False
        Dim oDataRowArr() As DataRow = Nothing
        Dim sWhereClause As String = ""
        Dim oNewLogDetRow As DataRow = Nothing
        Try
            If moLogFileDetail Is Nothing Then
                moLogFileDetail = cInit.GetBlankDataTable(ms_Table_UserLog, cInit.Database, "")
            End If

            If mbFirstRowAdded Then
                ' The file name is quoted through QuotedString before it goes into the
                ' DataTable.Select filter expression.
                sWhereClause = ms_Field_user_log_filechanged & " = " & moGlobalGen.QuotedString(sChangedFileName.Trim, False)
                oDataRowArr = moLogFileDetail.Select(sWhereClause)
                ' Select returns an empty array when there is no match, which leads to the Else
                ' branch.
                If oDataRowArr IsNot Nothing Then
                    If oDataRowArr.Length > 0 Then
                        'Do nothing need not add as only file has been modified

                    Else
                        oNewLogDetRow = moLogFileDetail.NewRow()
                        oNewLogDetRow.Item(ms_Field_user_login_time) = moFirstRow.Item(ms_Field_user_login_time)
                        oNewLogDetRow.Item(ms_Field_user_log_filechanged) = sChangedFileName.Trim
                        oNewLogDetRow.Item(ms_Field_user_id) = cInit.CurrentLoggedInUser
                        oNewLogDetRow.Item(ms_Field_user_log_id) = GetMaxID(ms_Table_UserLog)

                        moLogFileDetail.Rows.Add(oNewLogDetRow)
                    End If

                End If

            Else

                moFirstRow.Item(ms_Field_user_log_filechanged) = sChangedFileName
                moFirstRow.Item(ms_Field_user_id) = cInit.CurrentLoggedInUser
                moFirstRow.Item(ms_Field_user_log_id) = GetMaxID(ms_Table_UserLog)
                moLogFileDetail.Rows.Add(moFirstRow)
                mbFirstRowAdded = True
            End If
            bRetVal = True


        Catch ex As Exception
            bRetVal = False
            moException.HandleException(ex)
        Finally
            oDataRowArr = Nothing
            oNewLogDetRow = Nothing
            AddChangedFileToLog = bRetVal

        End Try
    End Function

    ''' <summary>
    ''' Groups the loaded rows into sessions. A row starts a new session when its login time differs
    ''' by at least one second from the previous row's, or when its user differs. Otherwise its file
    ''' joins the last session. For example, rows (u1, t, a), (u1, t, b), (u2, t, c) give two
    ''' sessions, and the first holds files a and b.
    ''' </summary>
    Private Function AssignDataToStructure() As Boolean
        Dim bRetVal As Boolean = False
        Dim sUserID As String = ""
        Dim sPrevUserID As String = ""
        Dim uLogDetails As New UserLogDetails
        Dim dLogInTime As Date
        Dim dLogOutTime As Date
        Dim iCurLogDetID As Integer = 0
        ' Each session is added once and iCurLogDetID goes up with it, so iCurLogDetID - 1 is
        ' always the last session.
        Dim iCurFileChangedID As Integer = 0

        Try
            If mColLogDetails IsNot Nothing Then
                mColLogDetails.Clear()
            Else
                mColLogDetails = New Collection(Of UserLogDetails)
            End If

            For Each orow As DataRow In moLogFileDetail.Rows
                RaiseEvent DisplayStatus(GetLangString(204))
                sUserID = "" & orow.Item(ms_Field_user_id)
                ' A NULL login time makes this cast throw. The Catch then returns False, with the
                ' list filled only up to that row.
                dLogInTime = CType(orow.Item(ms_Field_user_login_time), Date)

                ' dLogOutTime actually holds the previous row's login time (see the end of the
                ' loop). For the first row it is still the default Date value, so a new session
                ' always starts there.
                If DateDiff(DateInterval.Second, dLogInTime, dLogOutTime) <> 0 Or sUserID <> sPrevUserID Then
                    iCurFileChangedID = 0
                    uLogDetails = New UserLogDetails
                    uLogDetails.oChanedFiles = New Collection(Of FilesChangedDetails)
                    uLogDetails.dtLogInTime = dLogInTime
                    uLogDetails.sUserID = sUserID
                    uLogDetails.dtLogOutTime = CType(orow.Item(ms_Field_user_logout_time), Date)
                    uLogDetails.iLogIndex = mColLogDetails.Count
                    mColLogDetails.Add(uLogDetails)

                    Dim uChanged As New FilesChangedDetails
                    uChanged.sFileName = "" & orow.Item(ms_Field_user_log_filechanged)
                    uChanged.iFileIndex = uLogDetails.oChanedFiles.Count
                    iCurFileChangedID = iCurFileChangedID + 1
                    uLogDetails.oChanedFiles.Add(uChanged)
                    iCurLogDetID += 1

                Else
                    Dim uChanged As New FilesChangedDetails
                    uChanged.sFileName = "" & orow.Item(ms_Field_user_log_filechanged)
                    ' uLogDetails still refers to the last session's file collection, so this
                    ' count is the index of the new entry.
                    uChanged.iFileIndex = uLogDetails.oChanedFiles.Count
                    iCurFileChangedID = iCurFileChangedID + 1
                    mColLogDetails.Item(iCurLogDetID - 1).oChanedFiles.Add(uChanged)


                End If
                ' Keeps this row's login time and user for comparison with the next row.
                dLogOutTime = orow.Item(ms_Field_user_login_time)
                sPrevUserID = "" & orow.Item(ms_Field_user_id)
            Next orow
            bRetVal = True
        Catch ex As Exception
            bRetVal = False

            moException.HandleException(ex)
        Finally
            RaiseEvent DisplayStatus("")
            AssignDataToStructure = bRetVal
        End Try
    End Function
    ''' <summary>
    ''' Returns MAX(user_log_id) + 1 for the given table. On an empty table the scalar is NULL and
    ''' reaches CInt1 as an empty string. A failed connection or an exception gives 0.
    ''' </summary>
    Private Function GetMaxID(ByVal sTableName As String) As Integer
        Dim iCurID As Integer = 0
        Dim sSQL As String = ""
        Dim bConOpen As Boolean = False

        Try
            If cInit.Database.OpenConnection() = True Then
                sSQL = "SELECT MAX(user_log_id) FROM " & sTableName
                iCurID = moGlobalGen.CInt1("" & cInit.Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSQL))
                iCurID = iCurID + 1
            End If
        Catch ex As Exception
            iCurID = 0
            moException.HandleException(ex)
        Finally
            GetMaxID = iCurID
        End Try
    End Function
    ''' <summary>
    ''' Builds the filter shared by the query, clear and archive methods. Starting with "WHERE 1=1"
    ''' lets each condition be appended with " AND". If an exception occurs, the text built up to
    ''' that point is returned.
    ''' </summary>
    Private Function BuildWhereClause() As String

        Dim sWhereClause As String = ""
        ' Never assigned, so it holds the default Date value, which marks a bound as unset.
        Dim dDefaultTime As Date

        Try

            sWhereClause = " WHERE 1=1"

            ' Access takes #...# date literals in the MM/dd/yyyy order written here; SQL Server takes
            ' the ISO 8601 'yyyy-MM-ddThh:mm:ss' form, which it reads alike in every language.
            Dim sFromDate As String = "#" & Format(mdtFromDate, "MM/dd/yyyy") & " 00:00:00#"
            ' The leading space separates the literal from the "<=" it is appended to.
            Dim sToDate As String = " #" & Format(mdtToDate, "MM/dd/yyyy") & " 23:59:59#"
            If cInit.Database.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.SQLServer Then
                sFromDate = "'" & Format(mdtFromDate, "yyyy-MM-dd") & "T00:00:00'"
                sToDate = " '" & Format(mdtToDate, "yyyy-MM-dd") & "T23:59:59'"
            End If
            ' With both bounds, the filter covers from the start of the From day to 23:59:59 of
            ' the To day. With one bound set, only that side is limited.
            If mdtFromDate <> dDefaultTime And mdtToDate <> dDefaultTime Then

                sWhereClause = sWhereClause & " AND user_login_time >=" & sFromDate & " AND user_login_time <=" & sToDate
            ElseIf mdtFromDate <> dDefaultTime Then

                sWhereClause = sWhereClause & " AND user_login_time >=" & sFromDate
            ElseIf mdtToDate <> dDefaultTime Then

                sWhereClause = sWhereClause & " AND user_login_time<=" & sToDate
            End If

            If moUsersToGetLogDetails IsNot Nothing Then
                If moUsersToGetLogDetails.Rows.Count > 0 Then
                    ' GetInQueryString builds the IN list from the "UserID" column of the supplied
                    ' table.
                    sWhereClause = sWhereClause & " AND " & ms_Field_user_id & " IN (" & GetInQueryString(moUsersToGetLogDetails, "UserID") & ")"
                End If

            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            BuildWhereClause = sWhereClause
        End Try

    End Function

    ''' <summary>
    ''' A valid index is 0 to Count - 1. If mColLogDetails is still Nothing, reading Count throws,
    ''' and the Catch turns that into False.
    ''' </summary>
    Private Function VerifyIndex(ByVal iIndex As Integer) As Boolean
        Dim bRetVal As Boolean = True

        Try
            If iIndex < 0 Or iIndex >= mColLogDetails.Count Then
                bRetVal = False
            End If
        Catch ex As Exception
            bRetVal = False

            moException.HandleException(ex)

        Finally
            VerifyIndex = bRetVal

        End Try
    End Function
#End Region

    ''' <summary>
    ''' Prepares an empty UserLog table and the pending first row, holding the current user and the
    ''' construction time as login time. The row is added to the table only by AddChangedFileToLog
    ''' or SaveToLog.
    ''' </summary>
    Sub New()
        moGlobalGen = New PriroZo.cGlobalGen
        moException = New PriroZo.cException

        If moLogFileDetail Is Nothing Then
            moLogFileDetail = cInit.GetBlankDataTable(ms_Table_UserLog, cInit.Database, "")
            'Decided not to insert initial row as it break programatic structure and by putting in staion table will create problem
            'to compensate this with a custom message(GetLangString("99")
            moFirstRow = moLogFileDetail.NewRow
            moFirstRow.Item(ms_Field_user_id) = cInit.CurrentLoggedInUser
            moFirstRow.Item(ms_Field_user_login_time) = Now
            mbFirstRowAdded = False

        End If

    End Sub
#End Region
#Region "Events"
    ''' <summary>
    ''' Raised with progress text during long loops and with an empty string when the work ends.
    ''' </summary>
    Public Event DisplayStatus(ByVal sMessage As String)
#End Region
#Region "Enums"
    Public Enum ClearLogTypeEnum
        FromCurrentLog = 1
        FromArchievedLog = 2
        ''' <summary>
        ''' FromBoth is 1 Or 2, which is 3. ClearLog compares the type with equality, not as bit
        ''' flags.
        ''' </summary>
        FromBoth = ClearLogTypeEnum.FromCurrentLog Or ClearLogTypeEnum.FromArchievedLog
    End Enum
#End Region

End Class
