#Region " Imports "

Imports PriroZo
Imports PriroZo.mCommonGlobals
Imports System.IO
Imports System.IO.File
Imports System.IO.FileAttributes
Imports System.Data.OleDb
#End Region

''' <summary>
''' Brings a client report database in line with the master. It upgrades the client schema to
''' msBRASATECCurrentVersion, copies newer system reports with fresh ReportIDs, and then fixes the
''' IsDefault flags per report type.
''' </summary>
Public Class cDBCheck


#Region " Members "

#Region " Variables "

    ''' <summary>Report data version key in DbInfo table.</summary>
    Private Const msConst_ReportDataVersion As String = "ReportDataVersion"

    ''' <summary>Flag to decided whether to update Current database or not.</summary>
    Private mbUpdateDatabase As Boolean

    ''' <summary>Indicates the current report version of Current Database.</summary>
    Private msReportDataVersion As String
#End Region

#Region " Constants "
    ''' <summary>Current version of ReportDB_[XX].MDB</summary>
    Private Const msBRASATECCurrentVersion As String = "9.0"

    'DbInfo Table
    Private Const msField_DbKey As String = "DBKey"
    Private Const msField_DbValue As String = "DBValue"
    'Table Name
    Private Const msTable_DbInfo As String = "DBInfo"

    ''Used for Admin to Client Transfer
    Private Const msField_UpdateVersion As String = "UpdateVersion"
    Private Const msField_AppName As String = "AppName"
    Private Const msField_ReportType As String = "ReportType"
    Private Const msTable_UpDatedReports As String = "UpDatedReports"

    ''ReportdefDB constants
    'Field Name
    Private Const msField_Application_Name As String = "Application_Name"
    Private Const msField_ReportName As String = "ReportName"
    Private Const msField_ReportID As String = "ReportID"
    Private Const msField_IsDefault As String = "IsDefault"
    Private Const msField_SystemReport As String = "SystemReport"

    'Table Name(BRASATEC Reports05)
    Private Const msTable_tblReportName As String = "tblReportName"
    Private Const msTable_tblGeneral As String = "tblGeneral"
    Private Const msTable_tblReportDetails As String = "tblReportDetails"
    Private Const msTable_tblSections As String = "tblSections"
    Private Const msTable_tblPositions As String = "tblPositions"

    Private Const msConst_DBVersion As String = "DBVersion"
    Private Const msConst_DBDate As String = "DBDate"

#End Region

#Region " Member Variables "
    Private msErrorMessage As String = ""
    'This should be in client database
    Private msClientMDBPath As String = ""
    Private msMasterMDBPath As String = ""
    Private moGlobalGen As New cGlobalGen
    Private moException As New cException()
#End Region
#End Region

#Region " Properties "
    Public ReadOnly Property CurrentDBVersion() As String
        Get
            CurrentDBVersion = msBRASATECCurrentVersion
        End Get
    End Property

    ''' <summary>
    ''' Must be non-empty before UpdateReportData is called. It is stored under the
    ''' ReportDataVersion key in DbInfo.
    ''' </summary>
    Public WriteOnly Property ReportDataVersion() As String
        Set(ByVal Value As String)
            msReportDataVersion = Value
        End Set
    End Property

    ''' <summary>
    ''' False turns off the schema upgrade in UpdateBRASATECReportDB.
    ''' </summary>
    Public WriteOnly Property UpdateDatabase() As Boolean
        Set(ByVal Value As Boolean)
            mbUpdateDatabase = Value
        End Set
    End Property

    ''' <summary>
    ''' Set only by ValidateMDBPaths.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = msErrorMessage
        End Get
    End Property
    Public WriteOnly Property MasterDatabasePath() As String
        Set(ByVal Value As String)
            msMasterMDBPath = Value
        End Set
    End Property

    Public WriteOnly Property ClientDatabasePath() As String
        Set(ByVal Value As String)
            msClientMDBPath = Value
        End Set
    End Property
#End Region

#Region " Constructors "

    ''' <summary> Overloaded Constructor
    '''         Set UpdateDatabase = True so that the application will update the Report DB if current version is old
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' By default the client schema is upgraded whenever its DBVersion is below
        ' CurrentDBVersion.
        mbUpdateDatabase = True

    End Sub
#End Region

#Region "Private Function"
    ''' <summary>
    ''' oDatabase is always replaced with a new instance, so any object the caller created
    ''' beforehand is dropped. This is also why callers may pass Nothing.
    ''' </summary>
    Public Sub InitializaDatabase(ByRef oDatabase As PriroZo.cDatabase, ByVal sDbPath As String)

        oDatabase = New PriroZo.cDatabase
        oDatabase.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.Access
        oDatabase.MDBPath = sDbPath

    End Sub
    ''' <summary>
    ''' Returns False for a read-only file, and also when GetAttributes throws, because bSuccess
    ''' starts False and Finally assigns it. Exit Function inside Try still runs Finally.
    ''' </summary>
    Private Function CheckFileAttributes(ByVal sFileName As String, ByRef sErrMsg As String) As Boolean
        Dim bSuccess As Boolean

        Try

            If (GetAttributes(sFileName) And FileAttributes.ReadOnly) Then
                bSuccess = False
                sErrMsg = mGlobal.GetLangString(137) & " : " & sFileName
                GoTo ErrHandler
            End If

            ' if this point reached then no errors!
            bSuccess = True

            Exit Function

ErrHandler:

        Catch ex As Exception
            ' resume here
        Finally
            CheckFileAttributes = bSuccess
        End Try


    End Function

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' The checks run in order (client set, master set, client exists, master exists) and stop at
    ''' the first failure, so msErrorMessage holds only that one message. It is not cleared on
    ''' success.
    ''' </summary>
    Private Function ValidateMDBPaths() As Boolean
        ValidateMDBPaths = True
        Try

            'Check masterpath and clientpath is empty
            If msClientMDBPath.Trim = "" Then
                ValidateMDBPaths = False
                msErrorMessage = mGlobal.GetLangString("Client MDB Path is not defined.")
            End If

            If ValidateMDBPaths Then
                If msMasterMDBPath.Trim = "" Then
                    ValidateMDBPaths = False
                    msErrorMessage = mGlobal.GetLangString("Master MDB Path is not defined.")
                End If
            End If

            If ValidateMDBPaths Then
                If File.Exists(msClientMDBPath) Then
                    ValidateMDBPaths = True
                Else
                    ValidateMDBPaths = False
                    msErrorMessage = mGlobal.GetLangString("Client MDB Path" & msClientMDBPath & " is not valid.")
                End If
            End If

            If ValidateMDBPaths Then
                If File.Exists(msMasterMDBPath) Then
                    ValidateMDBPaths = True
                Else
                    ValidateMDBPaths = False
                    msErrorMessage = mGlobal.GetLangString("Master MDB Path" & msMasterMDBPath & " is not valid.")
                End If
            End If

        Catch ex As Exception
            ValidateMDBPaths = False
            moException.HandleException(ex)

        End Try
    End Function

    ''' <summary>
    ''' Returns False only when the client's report data version is below the given one, or on an
    ''' error. If the client version cannot be read, the result stays True. For example, a client
    ''' "1.1" against "1.10" compares 1.01 with 1.10 and gives False.
    ''' </summary>
    Public Function ValidReportDataVersion(ByVal sReportDataVersion As String) As Boolean
        ValidReportDataVersion = True
        Dim oDatabase As cDatabase
        Dim sMDBReportDataVersion As String = ""
        Dim sParamReportDataVersion As String = ""
        'GetReportDataversion of current database

        Try
            oDatabase = New cDatabase
            InitializaDatabase(oDatabase, msClientMDBPath)
            ValidReportDataVersion = True

            If GetReportDataVersion(sMDBReportDataVersion) = True Then
                'change the value such that versions can be compared 1.1 => 1.01 
                sParamReportDataVersion = sReportDataVersion
                ChangeForCompare(sMDBReportDataVersion)
                ChangeForCompare(sParamReportDataVersion)

                If (moGlobalGen.CSng1("" & sMDBReportDataVersion) < moGlobalGen.CSng1("" & sParamReportDataVersion)) Then
                    ValidReportDataVersion = False
                End If

            End If

        Catch ex As Exception
            ValidReportDataVersion = False
        End Try

    End Function

    Public Function UpdateReportData() As Boolean
        Dim lngReportID As Long
        Dim iDetailsCount As Integer
        Dim lLastInsertID As Long
        Dim lngAffected As Long
        Dim bSuccess As Boolean
        Dim iIndex As Integer
        Dim iSectionsCount As Integer
        Dim iType As Integer
        'Variables used for Database Connection
        Dim oClientdb, oMasterDb As cDatabase
        Dim masterTable As Data.DataTable
        Dim clientTable As Data.DataTable
        Dim sSQL As String = ""
        Dim sTableName As String = ""
        Dim oMasterDT As Data.DataTable
        Dim oMasterDR As Data.DataRow
        Dim masterDR As Data.DataRow
        Dim oClientDR As Data.DataRow
        'Variables for Arrays to Hold information
        Dim oaryTableNames() As Object
        'Variables from Master From Which Data Would be Copied
        Dim sAppName As String
        Dim AppReportTypeDR As DataTable
        Dim iDefaultCount As Integer
        Dim MaxDR As DataTable
        Dim iMaxReportId As Long
        'Variables Holding the Data with which the DB would be updated
        Dim sUpdatedAppName As String
        Dim sUpdatedReportType As String
        Dim bDestruct As Boolean
        Dim lUpdateResult As Long
        Dim UpdatedReports() As UpdatedReport
        Dim iUpdatedReportsCount As Integer
        Dim iMasterMaxVersion As Integer
        Dim iClientMaxVersion As Long
        Dim ReportDataTable As DataTable


        bSuccess = True
        'Arrays to Hold the Data
        ReDim oaryTableNames(0)

        Try
            ' The client schema is upgraded before any data is copied, and ReportDataVersion must
            ' be set. If either check fails, the method returns False without opening either
            ' database.
            If Not UpdateBRASATECReportDB() Then
                bSuccess = False
            ElseIf msReportDataVersion = "" Then
                bSuccess = False
            End If

            If bSuccess = True Then
                'Set The Arrays with The Information as to which tables to Copy
                ReDim oaryTableNames(3)
                oaryTableNames(0) = msTable_tblGeneral
                oaryTableNames(1) = msTable_tblSections
                oaryTableNames(2) = msTable_tblReportDetails
                oaryTableNames(3) = msTable_tblPositions

                oMasterDb = New cDatabase
                oClientdb = New cDatabase
                'Initialize And Open Database Connection
                InitializaDatabase(oMasterDb, msMasterMDBPath)
                InitializaDatabase(oClientdb, msClientMDBPath)

                If oMasterDb.OpenConnection = True Then
                    If oClientdb.OpenConnection Then
                        bSuccess = True
                    Else
                        bSuccess = False
                    End If
                Else
                    bSuccess = False
                End If
                If bSuccess = True Then

                    'Get Current Version from Client

                    sSQL = "SELECT MAX(" & msField_UpdateVersion & ") as ClientVersion FROM " & msTable_UpDatedReports
                    ' This is the highest version already applied on the client. Master rows above
                    ' it are the candidates for copying.
                    iClientMaxVersion = moGlobalGen.CLng1(oClientdb.ExecuteQuery(CommandType.ExecuteScalar, sSQL))
                    iUpdatedReportsCount = 0
                    ReDim UpdatedReports(iUpdatedReportsCount)


                    'Retrieve Reports Which Have to Updated(ie. Master Version > Client Version)
                    sSQL = "SELECT * FROM " & msTable_UpDatedReports & " WHERE " & msField_UpdateVersion & " > " & iClientMaxVersion
                    ' Only the newest UpdateVersion per AppName and ReportType pair is taken, and
                    ' only when it is above the client's highest recorded version, so each report
                    ' type is copied at most once per run.
                    sSQL = sSQL & " AND " & msField_UpdateVersion & " IN(SELECT MAX(" & msField_UpdateVersion & ") FROM " & msTable_UpDatedReports & " AS U WHERE U." & msField_AppName & "=" & msTable_UpDatedReports & "." & msField_AppName & " AND U." & msField_ReportType & "=" & msTable_UpDatedReports & "." & msField_ReportType & ")"
                    masterTable = oMasterDb.GetDataTableUsingDataReader(sSQL, "ReportData")

                    If Not (masterTable Is Nothing) Then
                        ' Deletes, inserts, default fixes and version records all go through this
                        ' one client transaction, which is committed only after all of them have
                        ' run.
                        oClientdb.BeginTrans()
                        'Get The Number Of Rows Returned
                        iUpdatedReportsCount = masterTable.Rows.Count

                        'If Number Of Reports To be Updated Are > 0 Then
                        If iUpdatedReportsCount > 0 Then
                            'Prepare Updated Reports Array
                            ReDim UpdatedReports(iUpdatedReportsCount)
                            'Loop Through Each Entry and Store in Array And Delete the Updated Reports From Client
                            For iIndex = 0 To masterTable.Rows.Count - 1
                                UpdatedReports(iIndex).sAppName = "" & masterTable.Rows(iIndex).Item(msField_AppName)
                                UpdatedReports(iIndex).sReportType = "" & masterTable.Rows(iIndex).Item(msField_ReportType)
                                UpdatedReports(iIndex).iVersion = moGlobalGen.CInt1(masterTable.Rows(iIndex).Item(msField_UpdateVersion))

                                sSQL = "SELECT " & msField_ReportID & " FROM " & msTable_tblReportName & " WHERE " & msField_ReportName & " = " & moGlobalGen.QuotedString(UpdatedReports(iIndex).sReportType, False)
                                lngReportID = CLng(oClientdb.ExecuteQuery(CommandType.ExecuteScalar, sSQL))
                                ' A client ReportID of zero or less means no match was found, so
                                ' no position rows are deleted.
                                If lngReportID > 0 Then
                                    sSQL = "DELETE FROM " & msTable_tblPositions & " WHERE " & msField_ReportID & " = " & lngReportID
                                    oClientdb.ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
                                End If

                                ' Only system reports (SystemReport = 'Y') of this application and
                                ' type are removed. Other reports of the same type stay.
                                sSQL = "DELETE FROM " & msTable_tblReportName & " WHERE " & _
                                        msField_Application_Name & "=" & moGlobalGen.QuotedString(UpdatedReports(iIndex).sAppName, False) & _
                                        " AND " & msField_ReportType & "=" & moGlobalGen.QuotedString(UpdatedReports(iIndex).sReportType, False) & _
                                        " AND " & msField_SystemReport & "=" & moGlobalgen.QuotedString("Y", False)
                                oClientdb.ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
                            Next iIndex
                            ' The child rows of the system reports just removed, and any others
                            ' left without a tblReportName row, go too, so that no new ID taken
                            ' below inherits them.
                            For iType = 0 To oaryTableNames.Length - 1
                                sSQL = "DELETE FROM " & oaryTableNames(iType) & " WHERE " & msField_ReportID & " NOT IN (SELECT " & msField_ReportID & " FROM " & msTable_tblReportName & ")"
                                oClientdb.ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
                            Next

                            'Find Out the Maximum ReportId FromThe Client DB
                            sSQL = "SELECT MAX(" & msField_ReportID & ") as MaxReportId FROM " & msTable_tblReportName
                            ' New ReportIDs continue above the client's current maximum, so they
                            ' do not clash with existing rows.
                            iMaxReportId = moGlobalGen.CLng1(oClientdb.ExecuteQuery(CommandType.ExecuteScalar, sSQL))

                            'Loop Through Each Updated Feature and Update the Entries In the Reports Database
                            For iIndex = 0 To iUpdatedReportsCount - 1

                                'Set The Updated Report's Application Name and Report Type
                                sUpdatedAppName = UpdatedReports(iIndex).sAppName
                                sUpdatedReportType = UpdatedReports(iIndex).sReportType

                                'Get The Application Name and Report Type Entry From the Master DB
                                ' With no master row for the pair, nothing is copied.
                                sSQL = "SELECT *  FROM " & msTable_tblReportName & " WHERE " & msField_Application_Name & "=" & moGlobalGen.QuotedString(sUpdatedAppName, False) & " AND " & msField_ReportType & "=" & moGlobalGen.QuotedString(sUpdatedReportType, False) & " AND " & msField_SystemReport & "=" & moGlobalgen.QuotedString("Y", False)
                                AppReportTypeDR = oMasterDb.GetDataTableUsingDataReader(sSQL, "SourceData")
                                'Get The DestTable
                                If Not (AppReportTypeDR Is Nothing) Then
                                    ' Each master row of the pair is copied in turn under a new ID
                                    ' of its own: its tblReportName row, then its child rows. For
                                    ' example, with a client maximum of 40 and three master rows
                                    ' to copy, the new IDs are 41, 42 and 43.
                                    For Each masterDR In AppReportTypeDR.Rows
                                        iMaxReportId = iMaxReportId + 1
                                        'Get The DestTable
                                        sSQL = "SELECT * from tblReportName"
                                        ReportDataTable = oClientdb.GetDataTableUsingDataReader(sSQL, "DestiData")
                                        If Not (ReportDataTable Is Nothing) Then
                                            'Insert The Result From Source Table to Dest Table. Change The ReportId Before Update
                                            oClientDR = ReportDataTable.NewRow
                                            oClientDR.ItemArray = masterDR.ItemArray
                                            oClientDR.Item(msField_ReportID) = iMaxReportId
                                            ' Child rows below are read with this master ReportID.
                                            lngReportID = CLng(masterDR.Item(msField_ReportID))
                                            ReportDataTable.Rows.Add(oClientDR)
                                            ' Only the newly added row is passed on, through
                                            ' GetChanges. The full client table is loaded only to
                                            ' give NewRow its schema.
                                            oClientdb.Save_To_Database(ReportDataTable.GetChanges, sSQL)

                                            'FROM MASTER COPY THE TABLES spefied in ARRAY oaryTableNames
                                            For iType = 0 To oaryTableNames.Length - 1
                                                sTableName = oaryTableNames(iType)

                                                'Get the Specific Report's Information from Source Table
                                                sSQL = "SELECT * FROM " & sTableName & " WHERE " & msField_ReportID & " =" & lngReportID
                                                'Filter By Report ID Also
                                                'Change The Report ID  And Set The New Report ID In The Destiantion Table  
                                                oMasterDT = oMasterDb.GetDataTableUsingDataReader(sSQL, "TableData")

                                                If Not (oMasterDT Is Nothing) Then
                                                    'Get The DestTable
                                                    sSQL = "SELECT * FROM " & sTableName
                                                    clientTable = oClientdb.GetDataTableUsingDataReader(sSQL, "DestiData")
                                                    If Not (clientTable Is Nothing) Then
                                                        'Insert The Result From Source Table to Dest Table. Change The ReportId Before Update
                                                        For Each oMasterDR In oMasterDT.Rows
                                                            oClientDR = clientTable.NewRow
                                                            oClientDR.ItemArray = oMasterDR.ItemArray
                                                            ' Child rows are given the new client ID so they
                                                            ' point at the tblReportName row inserted above
                                                            ' rather than at the master's ID.
                                                            oClientDR.Item(msField_ReportID) = iMaxReportId
                                                            clientTable.Rows.Add(oClientDR)
                                                        Next

                                                        oClientdb.Save_To_Database(clientTable.GetChanges, sSQL)
                                                    End If
                                                End If

                                            Next
                                        End If
                                    Next
                                End If 'IF Not AppReportTypeDS Is Nothing 

                            Next iIndex

                            'OPTIONAL:
                            'CHECK ALL THE REPORT GROUPS  Which Were Updated
                            'ARE THEY HAVING 1 DEFAULT REPORT ?
                            'ANY DEFAULT REPORT ?
                            'ANY OTHER REPORTS
                            sSQL = "SELECT COUNT(" & msField_ReportName & ") as DefaultCount , " & msField_ReportType & " FROM " & msTable_tblReportName & " WHERE " & msField_IsDefault & "=" & moGlobalgen.QuotedString("Y", False) & " Group By " & msField_ReportType
                            ReportDataTable = oClientdb.GetDataTableUsingDataReader(sSQL, "Data")
                            If Not (ReportDataTable Is Nothing) Then
                                If ReportDataTable.Rows.Count > 0 Then
                                    For iIndex = 0 To ReportDataTable.Rows.Count - 1
                                        iDefaultCount = moGlobalGen.CInt1(ReportDataTable.Rows(iIndex).Item("DefaultCount"))
                                        ' This only acts on a count of exactly 2. The system
                                        ' reports of that type are set to 'N', which leaves the
                                        ' other default in place. Counts of 3 or more are left as
                                        ' they are.
                                        If iDefaultCount = 2 Then
                                            sUpdatedReportType = ReportDataTable.Rows(iIndex).Item(msField_ReportType)
                                            sSQL = "UPDATE " & msTable_tblReportName & " SET " & msField_IsDefault & "=" & moGlobalgen.QuotedString("N", False) & " WHERE " & msField_ReportType & "=" & moGlobalgen.QuotedString(sUpdatedReportType, False) & " AND " & msField_SystemReport & "=" & moGlobalgen.QuotedString("Y", False)
                                            oClientdb.ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
                                        End If
                                    Next iIndex
                                End If 'If ReportDataTable.Rows.Count > 0 Then
                            End If

                            'MAKE SURE THAT EACH REPORTTYPE HAS ONE DEFAULT SET TO 'Y' IF TWO SET TO 'Y' FROM OLD DATABASE OR ONE SET TO 'N' IN NEW DATABASE THEN

                            sSQL = "SELECT DISTINCT " & msField_ReportType & " FROM " & msTable_tblReportName & " WHERE " & msField_ReportType & " NOT IN " & _
                                    " (SELECT " & msField_ReportType & " FROM " & msTable_tblReportName & " WHERE " & msField_IsDefault & "=" & moGlobalgen.QuotedString("Y", False) & " GROUP BY " & msField_ReportType & ")"
                            ReportDataTable = oClientdb.GetDataTableUsingDataReader(sSQL, "Data")
                            If Not (ReportDataTable Is Nothing) Then
                                If ReportDataTable.Rows.Count > 0 Then
                                    For iIndex = 0 To ReportDataTable.Rows.Count - 1
                                        sUpdatedReportType = ReportDataTable.Rows(iIndex).Item(msField_ReportType)
                                        sSQL = "UPDATE " & msTable_tblReportName & " SET " & msField_IsDefault & "=" & moGlobalgen.QuotedString("Y", False) & " WHERE " & msField_ReportType & "=" & moGlobalgen.QuotedString(sUpdatedReportType, False) & " AND " & msField_SystemReport & "=" & moGlobalgen.QuotedString("Y", False)
                                        oClientdb.ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
                                    Next iIndex

                                End If 'If ReportDataTable.Rows.Count > 0 Then
                            End If

                            'RECORD THE UPDATED REPORTS IN THE CLIENT DATABASE

                            For iIndex = 0 To iUpdatedReportsCount - 1
                                sSQL = "INSERT INTO " & msTable_UpDatedReports & "(" & msField_AppName & "," & msField_ReportType & "," & msField_UpdateVersion & ") " & _
                                        "VALUES(" & moGlobalgen.QuotedString(UpdatedReports(iIndex).sAppName, False) & "," & moGlobalgen.QuotedString(UpdatedReports(iIndex).sReportType, False) & "," & UpdatedReports(iIndex).iVersion & ")"
                                oClientdb.ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
                            Next

                        End If 'If iUpdatedReportsCount > 0 Then


                        'Put in the database the information about the 'REPORT DATA VERSION'
                        'SQL to UPDATE THE VERSION INFORMATION
                        'UPDATE IF EXISTS TO THE NEW REPORT UPDATE VERSION
                        sSQL = "UPDATE " & msTable_DbInfo & " SET " & msField_DbValue & " =" & moGlobalgen.QuotedString(msReportDataVersion, False) & " WHERE " & msField_DbKey & "=" & moGlobalgen.QuotedString(msConst_ReportDataVersion, False)
                        lUpdateResult = oClientdb.ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
                        'INSERT THE NEW VERSION ONLY IF NOT ALREADY UPDATED
                        If lUpdateResult = 0 Then
                            sSQL = "INSERT INTO DbInfo(" & msField_DbKey & "," & msField_DbValue & ") " & _
                                    "VALUES(" & moGlobalgen.QuotedString(msConst_ReportDataVersion, False) & "," & moGlobalgen.QuotedString(msReportDataVersion, False) & ")"
                            oClientdb.ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
                        End If

                        oClientdb.CommitTrans()
                        bSuccess = True

                    End If 'MASTER TABLE / REPORTDEF tables  GOT
                End If 'OPENING CONNECTION SUCCESS

            End If 'UPDATING REPORTDEF2 DB

        Catch ex As Exception
            bSuccess = False
        Finally
            ' Closing the client connection also undoes its transaction when an error came before
            ' the commit.
            If Not oClientdb Is Nothing Then oClientdb.CloseConnection()
            If Not oMasterDb Is Nothing Then oMasterDb.CloseConnection()
            UpdateReportData = bSuccess
        End Try

    End Function

    Public Function GetReportDataVersion(ByRef sReportVersion As String) As Boolean

        Dim bSuccess As Boolean = False
        Dim fClientVer As Single = 0.0
        Dim fMasterVer As Single = 0.0
        Try
            ' The schema upgrade runs first so that DbInfo exists before the version is read. On
            ' an upgrade failure, sReportVersion is left as the caller passed it.
            If ValidateMDBPaths() Then
                If UpdateBRASATECReportDB() = False Then
                    GoTo ErrHandler
                End If
                'Pass only the ClientMDB file path
                sReportVersion = GetMDBReportVersion(False)
                bSuccess = True
            Else
                sReportVersion = ""

            End If

            Exit Function
ErrHandler:
        Catch ex As Exception
            sReportVersion = ""
            moException.HandleException(ex)

        Finally
            GetReportDataVersion = bSuccess

        End Try
    End Function

    ''' <summary>
    ''' This reads the master only and does not run the schema upgrade. Both outputs are "" when a
    ''' path check fails.
    ''' </summary>
    Public Function GetMasterRptDataVersion(ByRef sReportVersion As String, ByRef sDBVersion As String) As Boolean

        Dim bSuccess As Boolean = False
        Dim fClientVer As Single = 0.0
        Dim fMasterVer As Single = 0.0
        Try
            If ValidateMDBPaths() Then
                'Pass Only the Master Mdb file path to get master versions
                sReportVersion = GetMDBReportVersion(True)
                sDBVersion = GetMDBDBVersion(True)
                bSuccess = True
            Else
                sReportVersion = ""
                sDBVersion = ""

            End If


        Catch ex As Exception
            sReportVersion = ""
            moException.HandleException(ex)

        Finally
            GetMasterRptDataVersion = bSuccess

        End Try
    End Function

    ''' <summary>
    ''' Pads a one-digit second part with a leading zero so that versions compare as numbers. For
    ''' example, "1.1" becomes "1.01", "9.0" becomes "9.00", and "1.10" stays as it is because 10 is
    ''' above 9. When padding happens, any parts after the second are dropped ("1.2.3" becomes
    ''' "1.02"). A value with no dot is left unchanged, and Nothing becomes "".
    ''' </summary>
    Public Sub ChangeForCompare(ByRef sValue As String)
        Dim bSuccess As Boolean = False
        Dim sRemaining As String = ""
        Dim arrVer() As String

        Try
            If Not sValue Is Nothing Then
                ' Only the first two dot-separated parts are used.
                arrVer = sValue.Split(CType(".", Char))

                If Not arrVer Is Nothing Then

                    If arrVer.Length > 1 Then
                        'if decimal points > 1 then skip validation
                        If (moGlobalGen.CInt1(arrVer(1))) <= 9 Then
                            sRemaining = "0" & arrVer(1)
                            sValue = arrVer(0) & "." & sRemaining
                        End If
                    End If

                    Exit Sub
                End If
            Else
                sValue = ""
            End If

            Exit Sub

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region " Private Methods "

    Private Function UpdateBRASATECReportDB() As Boolean
        'Check for Current DBVersion
        'Check we have a DBVersion Table. If not create DBVersion Table.
        'Add DBVersion value to table.
        'Get the MasterMDB and Client MDB strings.
        'Check what version of Client MDB VERSION.

        Dim bIsClientDBOld As Boolean = False
        Dim bSuccess As Boolean = True
        Dim bTransComplete As Boolean = False
        Dim sSQL As String = ""
        Dim sClientDBVersion As String = ""
        Dim sCurrentDBVer As String = ""
        Dim oDatabase As cDatabase = Nothing

        Try
            ' When UpdateDatabase is False, nothing is checked or changed, and the function
            ' returns True.
            If mbUpdateDatabase Then
                oDatabase = New cDatabase
                InitializaDatabase(oDatabase, msClientMDBPath)
                With oDatabase
                    If .OpenConnection Then
                        .BeginTrans()
                        bTransComplete = True


                        If ValidateMDBPaths() Then

                            'Part 2 : Check what is the current version of Client DB (which is a BRASATECReportsxx.mdb File.) .
                            'Get The version Info by looking into DBINFO Table 

                            'CHECK IF THE TABLE EXISTS. IF NOT CREATE THAT TABLE
                            If IsTablePresent(msTable_DbInfo) = False Then
                                sSQL = " CREATE TABLE " & msTable_DbInfo & "(" & msField_DbKey & " TEXT(30) PRIMARY KEY NOT NULL," & _
                                                    msField_DbValue & " TEXT(50))"
                                .ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
                            End If

                            If bSuccess Then

                                sSQL = " SELECT " & msField_DbValue & " FROM " & msTable_DbInfo & " WHERE " & msField_DbKey & "=" & moGlobalGen.QuotedString(msConst_DBVersion, False)

                                sClientDBVersion = oDatabase.ExecuteQuery(CommandType.ExecuteScalar, sSQL)

                                ' An error from the version query fails the check. A missing
                                ' DBVersion row does not count as an error here.
                                If oDatabase.ErrorMsg = "" Then
                                    'Convert both versions so that they can be compared
                                    sCurrentDBVer = msBRASATECCurrentVersion

                                    ChangeForCompare(sClientDBVersion)
                                    ChangeForCompare(sCurrentDBVer)

                                    'Compare After Conversions

                                    If moGlobalGen.CSng1("" & sClientDBVersion) < moGlobalGen.CSng1("" & sCurrentDBVer) Then
                                        bIsClientDBOld = True
                                    End If
                                Else
                                    bSuccess = False
                                End If

                            End If

                            ' The table made and the version read are committed before the upgrade,
                            ' whose steps open connections of their own.
                            .CommitTrans()
                            .CloseConnection()

                            If bSuccess Then

                                ' The schema upgrade runs only when the client DBVersion is below
                                ' msBRASATECCurrentVersion after both have been padded.
                                If bIsClientDBOld Then
                                    sCurrentDBVer = msBRASATECCurrentVersion
                                    ChangeForCompare(sClientDBVersion)
                                    ChangeForCompare(sCurrentDBVer)

                                    'Compare After Conversions

                                    'If the Client DB is older, upgrade it to the current version
                                    If moGlobalGen.CSng1("" & sClientDBVersion) < moGlobalGen.CSng1("" & sCurrentDBVer) Then
                                        UpdateToVersionSeven()
                                    End If

                                End If

                            End If

                        End If 'VALIDATE MDB PATHS

                    End If 'OPEN CONNECTIOn SUCCESSFUL

                End With

            End If  'End Of Upgrade Connection

        Catch ex As Exception
            bSuccess = False

        Finally
            ' Still open only when the paths are invalid or an error came before the commit; closing
            ' it undoes the uncommitted transaction.
            If Not oDatabase Is Nothing Then oDatabase.CloseConnection()
            UpdateBRASATECReportDB = bSuccess


        End Try
    End Function

    ''' <summary>
    ''' The steps run in order and stop at the first failure. The version is written last, so a
    ''' partial upgrade leaves the old version in place and the whole upgrade runs again on the next
    ''' call. Each step can be repeated safely.
    ''' </summary>
    Private Function UpdateToVersionSeven() As Boolean

        Dim bSuccess As Boolean = False
        Try
            bSuccess = AddTbLPositions()
            If bSuccess Then
                bSuccess = AddFieldToTableGeneral()
            End If

            If bSuccess Then
                bSuccess = UpdateFieldSizeOfGraphicsLogoFile()
            End If

            If bSuccess Then
                bSuccess = UpdateDatabaseVersion(msBRASATECCurrentVersion)
            End If
        Catch ex As Exception
            bSuccess = False
        Finally
            UpdateToVersionSeven = bSuccess
        End Try

    End Function

    Private Function AddTbLPositions() As Boolean
        Dim bSuccess As Boolean
        Dim oDatabase As cDatabase
        Const msField_PositionOnReport As String = "PositionOnReport"
        Const msField_ReportID As String = "ReportId"
        Const msField_SectionID As String = "SectionId"
        Dim sSQL As String = ""
        Try
            oDatabase = New cDatabase
            InitializaDatabase(oDatabase, msClientMDBPath)


            With oDatabase
                If IsTablePresent(msTable_tblPositions) = False Then
                    If .OpenConnection Then
                        ' The composite key allows one row per report, section and position.
                        sSQL = " CREATE TABLE " & msTable_tblPositions & "( " & msField_ReportID & " Number" & "," & msField_SectionID & " Number" & ", " & " " & msField_PositionOnReport & " TEXT(2), PRIMARY KEY (" & msField_ReportID & "," & msField_SectionID & "," & msField_PositionOnReport & "))"
                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
                        If .ErrorMsg = "" Then
                            bSuccess = True
                        Else
                            bSuccess = False
                        End If
                        .CloseConnection()
                    End If
                Else
                    bSuccess = True
                End If

            End With

        Catch ex As Exception
            bSuccess = False

        Finally
            AddTbLPositions = bSuccess

        End Try
    End Function

    'Checks wheter the Table "sTableNametoCheck" is present in the client database
    'Returns True if present
    'Returns False if not present or if error
    Private Function IsTablePresent(ByVal sTableNameToCheck As String) As Boolean
        Dim bSuccess As Boolean = False
        Dim oDataSet As DataSet
        Dim oDatabase As cDatabase
        Dim sSQL As String = ""

        Try
            oDatabase = New cDatabase
            InitializaDatabase(oDatabase, msClientMDBPath)


            With oDatabase
                If .OpenConnection Then
                    sSQL = "SELECT * FROM " & sTableNameToCheck

                    oDataSet = New DataSet
                    oDataSet = .GetDataSet(sSQL, "Data")

                    ' An Integer compared with Nothing is compared with 0, so this is true
                    ' whenever at least one table came back.
                    If (Not oDataSet Is Nothing AndAlso oDataSet.Tables.Count <> Nothing) Then
                        bSuccess = True
                    End If
                    .CloseConnection()
                End If
            End With

        Catch ex As Exception
            bSuccess = False

        Finally
            oDatabase = Nothing
            IsTablePresent = bSuccess
        End Try
    End Function

    Private Function UpdateDatabaseVersion(ByVal sUpdateVersion As String) As Boolean
        Dim bSuccess As Boolean = False
        Dim oDbo As cDatabase
        Dim sSQL As String = ""
        Dim lAffected As Long


        Try

            oDbo = New cDatabase
            InitializaDatabase(oDbo, msClientMDBPath)

            With oDbo

                If .OpenConnection Then
                    ' This is an update-then-insert for both DBVersion and DBDate. The insert runs
                    ' only when the update touched no row.
                    sSQL = "UPDATE DBInfo SET DBValue = " & moGlobalGen.QuotedString(sUpdateVersion, False) & " WHERE DBKey = '" & msConst_DBVersion & "'"
                    lAffected = moGlobalGen.CLng1(.ExecuteQuery(CommandType.ExecuteNonQuery, sSQL))
                    If lAffected = 0 Then
                        'If version didn t exist then create it.
                        sSQL = "INSERT INTO DBInfo( " & msField_DbKey & " ," & msField_DbValue & ")" & _
                                " VALUES(" & moGlobalGen.QuotedString(msConst_DBVersion, False) & "," & moGlobalGen.QuotedString(sUpdateVersion, False) & ")"
                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
                    End If
                    'Update DBDate in DbInfo 
                    sSQL = "UPDATE DBInfo SET DBValue = " & moGlobalGen.QuotedString(Today.Date, False) & " WHERE DBKey = '" & msConst_DBDate & "'"
                    lAffected = moGlobalGen.CLng1(.ExecuteQuery(CommandType.ExecuteNonQuery, sSQL))

                    If lAffected = 0 Then
                        'If date didn t exist then create it.
                        sSQL = "INSERT INTO DBInfo( " & msField_DbKey & " ," & msField_DbValue & ")" & _
                                " VALUES(" & moGlobalGen.QuotedString(msConst_DBDate, False) & "," & moGlobalGen.QuotedString(Today.Date, False) & ")"
                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
                    End If

                    bSuccess = True
                    .CloseConnection()
                End If
            End With

        Catch ex As Exception
            bSuccess = False

        Finally
            UpdateDatabaseVersion = bSuccess
        End Try

    End Function

    ''' <summary>
    ''' Returns "" when the key is missing, the connection fails or an error occurs. The Finally
    ''' block closes the connection if it is still open.
    ''' </summary>
    Private Function GetMDBReportVersion(ByVal bForMasterMBD As Boolean) As String
        'This function retrieve report data version from master as well as from client database

        Dim oDatabase As cDatabase = Nothing
        Dim bOpened As Boolean
        Dim sSQL As String = ""
        Dim oRS As IDataReader = Nothing
        Dim sVersion As String = ""
        Dim sTemp As String = ""

        Try
            sTemp = "SELECT DBVALUE FROM DBINFO WHERE DBKEY=" & moGlobalGen.QuotedString(msConst_ReportDataVersion, False)

            ' oDatabase starts as Nothing and is created through the ByRef argument.
            If bForMasterMBD = False Then
                InitializaDatabase(oDatabase, msClientMDBPath)
            Else
                InitializaDatabase(oDatabase, msMasterMDBPath)
            End If

            If oDatabase.OpenConnection Then
                bOpened = True

                oRS = oDatabase.ExecuteQuery(CommandType.ExecuteReader, sTemp)

                If Not oRS Is Nothing Then
                    If oRS.Read Then
                        sVersion = "" & oRS("DBVALUE")
                    End If
                    oRS.Close()
                    oRS = Nothing
                End If

                oDatabase.CloseConnection()
                bOpened = False
            End If

        Catch ex As Exception
            sVersion = ""
            moException.HandleException(ex)

        Finally
            If bOpened Then
                oDatabase.CloseConnection()
            End If
            oDatabase = Nothing

            GetMDBReportVersion = sVersion

        End Try
    End Function

    ''' <summary>
    ''' This works like GetMDBReportVersion but reads the DBVersion key.
    ''' </summary>
    Private Function GetMDBDBVersion(ByVal bForMasterMBD As Boolean) As String
        'This function retrieve the database version from master as well as from client database

        Dim oDatabase As cDatabase = Nothing
        Dim bOpened As Boolean
        Dim sSQL As String = ""
        Dim oRS As IDataReader = Nothing
        Dim sVersion As String = ""
        Dim sTemp As String = ""

        Try
            sTemp = "SELECT DBVALUE FROM DBINFO WHERE DBKEY=" & moGlobalGen.QuotedString(msConst_DBVersion, False)

            If bForMasterMBD = False Then
                InitializaDatabase(oDatabase, msClientMDBPath)
            Else
                InitializaDatabase(oDatabase, msMasterMDBPath)
            End If

            If oDatabase.OpenConnection Then
                bOpened = True

                oRS = oDatabase.ExecuteQuery(CommandType.ExecuteReader, sTemp)

                If Not oRS Is Nothing Then
                    If oRS.Read Then
                        sVersion = "" & oRS("DBVALUE")
                    End If
                    oRS.Close()
                    oRS = Nothing
                End If

                oDatabase.CloseConnection()
                bOpened = False
            End If

        Catch ex As Exception
            sVersion = ""
            moException.HandleException(ex)

        Finally
            If bOpened Then
                oDatabase.CloseConnection()
            End If
            oDatabase = Nothing

            GetMDBDBVersion = sVersion

        End Try
    End Function

    Private Function AddFieldToTableGeneral() As Boolean
        'Checks whether the field "PaperSize" exists in tblGeneral
        'If it exists returns true
        'If it does not exist adds field and then returns true on success
        'If error adding the field then returns false
        Dim bSuccess As Boolean
        Dim oDatabase As cDatabase
        Dim sSQL As String = ""
        Try
            oDatabase = New cDatabase
            InitializaDatabase(oDatabase, msClientMDBPath)

            With oDatabase
                ' The column is added only when it is absent, so a rerun after a partial upgrade
                ' does not fail here.
                If IsFieldPresent(msTable_tblGeneral, "PaperSize") = False Then
                    If .OpenConnection Then
                        sSQL = "ALTER TABLE tblGeneral add column PaperSize TEXT(50)"
                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)

                        If .ErrorMsg = "" Then
                            bSuccess = True
                        Else
                            bSuccess = False
                        End If
                        .CloseConnection()
                    End If
                Else
                    bSuccess = True
                End If
            End With

        Catch ex As Exception
            bSuccess = False

        Finally
            AddFieldToTableGeneral = bSuccess
        End Try
    End Function

    Private Function IsFieldPresent(ByVal sTableNameToCheck As String, ByVal sFieldNameToCheck As String) As Boolean
        'Checks whether the Field exists in the Table
        'If it is present then returns True
        'If it is not present then return false

        Dim bSuccess As Boolean = False
        Dim oDataSet As DataSet
        Dim oDatabase As cDatabase
        Dim sSQL As String = ""

        Try
            oDatabase = New cDatabase
            InitializaDatabase(oDatabase, msClientMDBPath)


            With oDatabase
                If .OpenConnection Then
                    sSQL = "SELECT * FROM " & sTableNameToCheck

                    oDataSet = .GetDataSet(sSQL, "Data")

                    ' The check uses the column names of the result, so the field is matched by
                    ' name. If no table comes back, Tables(0) throws and the result is False.
                    If (Not oDataSet Is Nothing AndAlso oDataSet.Tables(0).Columns.Contains(sFieldNameToCheck)) Then
                        bSuccess = True
                    End If
                    .CloseConnection()
                End If
            End With

        Catch ex As Exception
            bSuccess = False
            moException.HandleException(ex)

        Finally
            oDatabase = Nothing
            IsFieldPresent = bSuccess
        End Try
    End Function

    ''' <summary>
    ''' Both columns are changed unconditionally, so this step can be repeated.
    ''' </summary>
    Private Function UpdateFieldSizeOfGraphicsLogoFile() As Boolean
        Dim bSuccess As Boolean
        Dim oDatabase As cDatabase
        Dim sSQL As String = ""
        Try
            oDatabase = New cDatabase
            InitializaDatabase(oDatabase, msClientMDBPath)

            With oDatabase
                If .OpenConnection Then
                    ' Both logo file name columns are widened to 255, the largest Jet TEXT size.
                    ' The second is changed only if the first succeeded, and False is returned if
                    ' the connection does not open.
                    sSQL = "ALTER TABLE tblGeneral ALTER COLUMN GraphicsFileName TEXT(255)"
                    .ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
                    If .ErrorMsg = "" Then
                        sSQL = "ALTER TABLE tblGeneral ALTER COLUMN GraphicsFileName2 TEXT(255)"
                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
                        If .ErrorMsg = "" Then
                            bSuccess = True
                        Else
                            bSuccess = False
                        End If
                    Else
                        bSuccess = False
                    End If
                    .CloseConnection()
                End If
            End With


        Catch ex As Exception
            bSuccess = False
        Finally
            UpdateFieldSizeOfGraphicsLogoFile = bSuccess
        End Try
    End Function

#End Region

#Region " Types "
    ''' <summary>
    ''' One row of the master UpDatedReports table. It is kept until the copy is done so the same
    ''' rows can be written to the client afterwards.
    ''' </summary>
    Private Structure UpdatedReport
        Dim iVersion As Integer
        Dim sAppName As String
        Dim sReportType As String
    End Structure
#End Region
End Class
