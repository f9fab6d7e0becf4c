' Keeps a client Access database in step with a master one: it brings the client's schema up to
' the version held in a constant, then replaces the client's system reports with newer ones from
' the master. Callers set the client and master paths, and for copying the report data version to
' record, before other calls, since each method builds its connections from those paths.
' UpdateReportData and GetReportDataVersion both run the schema step first, which creates the
' DBInfo key/value table if needed and adds tblPositions through UpdateToVersionSeven. Report
' copying then runs in one client transaction: it reads rows from the master, deletes and rewrites
' the client's system reports under fresh IDs, fixes defaults per report type and records which
' updates were applied. Version strings are compared as numbers after ChangeForCompare pads
' single-digit minor parts.
Option Strict Off
Option Explicit On

Imports PriroZo.mCommonGlobals
Imports PriroZo.mCustomErrNumbers
Imports System.Data.OleDb


Public Class cDBCheck

    ''' <summary>
    ''' One UpDatedReports row read from the master, kept so that its pair's client system reports
    ''' can be replaced and the row itself written back to the client once the copy is done.
    ''' </summary>
    Private Structure UpdatedReport
        Dim iVersion As Integer
        Dim sAppName As String
        Dim sReportType As String
    End Structure
    ''' <summary>
    ''' DBInfo key under which the client records the report data version set through
    ''' ReportDataVersion, and which GetMDBReportVersion reads from either database.
    ''' </summary>
    Private Const msConst_ReportDataVersion As String = "ReportDataVersion"
    ''' <summary>
    ''' When False, UpdateSSIReportDB does nothing and reports success, so neither the schema check
    ''' nor the upgrade runs; the constructor sets it to True.
    ''' </summary>
    Private mbUpdateDatabase As Boolean

    ''' <summary>
    ''' Written into the client's DBInfo at the end of UpdateReportData; an empty value makes that
    ''' method return False before any connection is opened.
    ''' </summary>
    Private msReportDataVersion As String

    ''' <summary>
    ''' Schema version the client is brought up to. It is compared with the client's DBVersion entry
    ''' after both pass through ChangeForCompare, and it is the value UpdateToVersionSeven stores.
    ''' </summary>
    Private Const msSSICurrentVersion As String = "7.0"
    Private Const msField_DbKey As String = "DBKey"
    Private Const msField_DbValue As String = "DBValue"
    Private Const msTable_DbInfo As String = "DBInfo"


    Private Const msField_UpdateVersion As String = "UpdateVersion"
    Private Const msField_AppName As String = "AppName"
    Private Const msField_ReportType As String = "ReportType"
    Private Const msTable_UpDatedReports As String = "UpDatedReports"

    Private Const msField_Application_Name As String = "Application_Name"
    Private Const msField_ReportName As String = "ReportName"
    Private Const msField_ReportID As String = "ReportID"
    Private Const msField_IsDefault As String = "IsDefault"
    Private Const msField_SystemReport As String = "SystemReport"
    Private Const msTable_tblReportName As String = "tblReportName"

    Private Const msTable_tblGeneral As String = "tblGeneral"
    Private Const msTable_tblReportDetails As String = "tblReportDetails"
    Private Const msTable_tblSections As String = "tblSections"
    Private Const msTable_tblPositions As String = "tblPositions"

    Private Const msConst_DBVersion As String = "DBVersion"
    Private Const msConst_DBDate As String = "DBDate"
    ''' <summary>
    ''' Set only by ValidateMDBPaths, to the message of the first failed check; it is never cleared,
    ''' so it can still hold an earlier failure after a later call succeeds.
    ''' </summary>
    Private msErrorMessage As String = ""
    Private msClientMDBPath As String = ""
    Private msMasterMDBPath As String = ""
    Private moGlobalGen As New PriroZo.cGlobalGen

    Private moException As New PriroZo.cException
#Region "public Interface for searching Report Data version from Database"
    ''' <summary>
    ''' Reports the target schema version, not the version stored in either database.
    ''' </summary>
    Public ReadOnly Property CurrentDBVersion() As String
        Get
            CurrentDBVersion = msSSICurrentVersion

        End Get
    End Property

    Public WriteOnly Property ReportDataVersion() As String
        Set(ByVal Value As String)
            msReportDataVersion = Value
        End Set
    End Property

    Public WriteOnly Property UpdateDatabase() As Boolean
        Set(ByVal Value As Boolean)
            mbUpdateDatabase = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = msErrorMessage
        End Get
    End Property

    ''' <summary>
    ''' Read by UpdateReportData and GetMasterRptDataVersion; ValidateMDBPaths also requires this
    ''' file to exist before the client-side methods go ahead.
    ''' </summary>
    Public WriteOnly Property MasterDatabasePath() As String
        Set(ByVal Value As String)
            msMasterMDBPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Every method that works on the client builds its connection from this path.
    ''' </summary>
    Public WriteOnly Property ClientDatabasePath() As String
        Set(ByVal Value As String)
            msClientMDBPath = Value
        End Set
    End Property
#End Region
#Region "Common Interfaces"
    ''' <summary>
    ''' Always replaces whatever oDatabase refers to with a new Access connection object for
    ''' sDbPath. The connection isn't opened here, so callers open and close it themselves.
    ''' </summary>
    Public Sub InitializaDatabase(ByRef oDatabase As PriroZo.cDatabase, _
                                   ByVal sDbPath As String)
        oDatabase = New PriroZo.cDatabase
        oDatabase.DatabaseType = DataSourceType.ACCESS
        oDatabase.MDBPath = sDbPath
    End Sub

    ''' <summary>
    ''' True when the file lacks the read-only attribute. A read-only file gives False with a
    ''' localized message plus the file name in sErrMsg; an exception, such as a missing file, also
    ''' gives False but leaves sErrMsg as it was.
    ''' </summary>
    Private Function CheckFileAttributes(ByVal sFileName As String, ByRef sErrMsg As String) As Boolean
        Dim bReturnValue As Boolean
        Try
            ' The read-only flag is And-ed with the file's attributes, and with Option Strict Off
            ' a non-zero result is taken as True.
            If (System.IO.FileAttributes.ReadOnly And System.IO.File.GetAttributes(sFileName)) Then
                bReturnValue = False
                sErrMsg = mGlobal.GetLangString(137) & " : " & sFileName
            Else
                bReturnValue = True
            End If
        Catch ex As Exception
        Finally
            CheckFileAttributes = bReturnValue
        End Try
    End Function

    ''' <summary>
    ''' Checks run in a fixed order: client path set, master path set, client file exists, master
    ''' file exists. They stop at the first failure and leave its message in msErrorMessage. Both
    ''' paths must name existing files for True, even for callers that use only one database.
    ''' </summary>
    Private Function ValidateMDBPaths() As Boolean
        Dim bSuccess As Boolean = True
        Try
            If msClientMDBPath.Trim = "" Then
                bSuccess = False
                msErrorMessage = mGlobal.GetLangString("Client MDB Path is not defined.")
            End If
            If bSuccess Then
                If msMasterMDBPath.Trim = "" Then
                    bSuccess = False
                    msErrorMessage = mGlobal.GetLangString("Master MDB Path is not defined.")
                End If
            End If

            If bSuccess Then
                If (System.IO.File.Exists(msClientMDBPath)) Then
                    bSuccess = True
                Else
                    bSuccess = False
                    msErrorMessage = mGlobal.GetLangString("Client MDB Path" & msClientMDBPath & " is not valid.")
                End If
            End If

            If bSuccess Then
                If (System.IO.File.Exists(msMasterMDBPath)) Then
                    bSuccess = True
                Else
                    bSuccess = False
                    msErrorMessage = mGlobal.GetLangString("Master MDB Path" & msMasterMDBPath & " is not valid.")
                End If
            End If
        Catch ex As Exception
            ' An exception goes to the shared handler and counts as a failure.
            bSuccess = False
            moException.HandleException(ex)
        Finally
            ValidateMDBPaths = bSuccess
        End Try
    End Function

    ''' <summary>
    ''' Updating is on by default, so the schema check runs unless a caller turns it off.
    ''' </summary>
    Public Sub New()
        mbUpdateDatabase = True
    End Sub

#End Region
    ''' <summary>
    ''' True unless the client's stored report data version is numerically lower than
    ''' sReportDataVersion, or an exception occurs. When the client version can't be read, because
    ''' of invalid paths or a failed schema step, the result stays True. Example: client "7.5" and
    ''' argument "7.10" become "7.05" and "7.10", and 7.05 &lt; 7.10 gives False.
    ''' </summary>
    Public Function ValidReportDataVersion(ByVal sReportDataVersion As String) As Boolean
        Dim bSuccess As Boolean = True
        Dim oSSIDatabase As PriroZo.cDatabase
        Dim sReportVersion As String = ""
        Dim sReportDataVer As String = ""
        Try
            oSSIDatabase = New PriroZo.cDatabase
            InitializaDatabase(oSSIDatabase, msClientMDBPath)
            bSuccess = True
            ' This call also runs the schema step on the client, so checking the version can
            ' change the database.
            If GetReportDataVersion(sReportVersion) Then 'From SSI Database..
                sReportDataVer = sReportDataVersion
                ChangeForCompare(sReportVersion)
                ChangeForCompare(sReportDataVer)
                ' The "" & prefix turns a Nothing value into an empty string before the numeric
                ' conversion.
                If (moGlobalGen.CSng1("" & sReportVersion) < moGlobalGen.CSng1("" & sReportDataVer)) Then
                    bSuccess = False

                End If
            End If
        Catch ex As Exception
            bSuccess = False

        Finally
            ValidReportDataVersion = bSuccess
        End Try
    End Function


    ''' <summary>
    ''' Copies the master's newer system reports into the client and records the new report data
    ''' version. It needs valid paths, a successful schema step and a non-empty ReportDataVersion,
    ''' or it returns False without writing. All client writes share one transaction that is
    ''' committed at the end, so the deletes, copies and version entry stand or fall together.
    ''' </summary>
    Public Function UpdateReportData() As Boolean

        Dim bSuccess As Boolean = True
        Dim iEnd As Integer
        Dim oSsiDbComm As PriroZo.cDatabase
        Dim oMasterDbComm As PriroZo.cDatabase
        Dim sSQL As String = ""
        Dim sTableName As String = ""
        Dim dtReportNames As DataTable
        Dim dtMasterReportNames As DataTable
        Dim drCurReport As DataRow
        ' Resized below to hold the four detail tables, in the order their rows are deleted and
        ' copied.
        Dim asUpadateTables() As Object = New Object(0) {}
        Dim lReportId As Long
        Dim sAppName As String
        Dim sReportType As String

        Dim lOldReportId As Long
        Dim Updates() As UpdatedReport
        Dim nUpdateCount As Long
        Dim dt As DataTable
        Dim dtDestination As DataTable
        Dim dtMasterData As DataTable
        Dim drData As DataRow
        Dim drMaster As DataRow
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim iDefaultCount As Integer
        Dim lDBReportDataVersion As Long
        Try
            If (Not UpdateSSIReportDB()) Then 'Bring SSI Database to Latest Version
                bSuccess = False
            ElseIf msReportDataVersion = "" Then
                bSuccess = False
            End If

            If bSuccess Then
                ReDim asUpadateTables(3)
                asUpadateTables(0) = msTable_tblGeneral
                asUpadateTables(1) = msTable_tblSections
                asUpadateTables(2) = msTable_tblReportDetails
                asUpadateTables(3) = msTable_tblPositions

                oMasterDbComm = New PriroZo.cDatabase
                oSsiDbComm = New PriroZo.cDatabase

                InitializaDatabase(oMasterDbComm, msMasterMDBPath)
                InitializaDatabase(oSsiDbComm, msClientMDBPath)


                'First Open Connection
                If (oMasterDbComm.OpenConnection) Then
                    If (oSsiDbComm.OpenConnection) Then
                        bSuccess = True
                    Else
                        bSuccess = False
                    End If
                Else
                    bSuccess = False
                End If
                'This is to pull the Updates..
                If bSuccess Then
                    ' Read from the client's own UpDatedReports, which this method fills at the
                    ' end of each run; master rows at or below this value were copied earlier.
                    sSQL = "SELECT MAX(UpdateVersion) as ClientVersion FROM UpDatedReports"
                    lDBReportDataVersion = moGlobalGen.CLng1(oSsiDbComm.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSQL))

                    iEnd = 0
                    'Find Out the Datatables for which Report Updates are required..
                    Updates = New UpdatedReport(iEnd) {}
                    ' A row qualifies only when it is newer than anything the client has applied
                    ' and its version is the latest of its own AppName/ReportType pair in the
                    ' master.
                    sSQL = "SELECT * FROM UpDatedReports WHERE UpdateVersion > " & lDBReportDataVersion & " AND UpdateVersion IN(SELECT MAX(UpdateVersion) FROM UpDatedReports AS U WHERE U.AppName=UpDatedReports.AppName AND U.ReportType=UpDatedReports.ReportType)"
                    dt = oMasterDbComm.GetDataTableUsingDataReader(sSQL, "ReportData")

                    ' If the master query returns no table, no transaction starts, the client is
                    ' left untouched and the method still returns True.
                    If dt IsNot Nothing Then
                        ' Everything from here to CommitTrans, the DBInfo write included, runs in
                        ' this transaction on the client connection.
                        oSsiDbComm.BeginTrans()


                        iEnd = dt.Rows.Count
                        ' With no newer updates, only the ReportDataVersion entry below is
                        ' written.
                        If iEnd > 0 Then
                            ' The array gets one slot more than there are rows; the loops below
                            ' use only the first iEnd.
                            Updates = New UpdatedReport(iEnd) {}
                            For i = 0 To dt.Rows.Count - 1
                                Updates(i).sAppName = "" & dt.Rows(i).Item(msField_AppName)
                                Updates(i).sReportType = "" & dt.Rows(i).Item(msField_ReportType)
                                Updates(i).iVersion = moGlobalGen.CInt1(dt.Rows(i).Item(msField_UpdateVersion))
                                ' Only system reports (SystemReport = 'Y') of the pair are
                                ' removed, so user reports of the same application and type stay,
                                ' along with their detail rows.
                                sSQL = "DELETE FROM tblReportName WHERE Application_Name=" & moGlobalGen.QuotedString(Updates(i).sAppName) & _
                                     " AND ReportType=" & moGlobalGen.QuotedString(Updates(i).sReportType) & " AND SystemReport=" & moGlobalGen.QuotedString("Y")
                                oSsiDbComm.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                            Next
                            ' The detail rows of the system reports just removed, and any others
                            ' left without a report-name row, go too, so that no new ID taken
                            ' below inherits them.
                            For j = 0 To asUpadateTables.Length - 1
                                sSQL = "DELETE FROM " & asUpadateTables(j) & " WHERE ReportID NOT IN (SELECT ReportID FROM tblReportName)"
                                oSsiDbComm.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                            Next

                            sSQL = "SELECT MAX(ReportID) as MaxReportId FROM tblReportName"
                            lReportId = moGlobalGen.CLng1(oSsiDbComm.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSQL))
                            ' New IDs continue from the client's highest ReportID, one per master
                            ' system report copied. For example, with a client maximum of 40 and
                            ' two reports, they get 41 and 42.
                            For i = 0 To iEnd - 1
                                sAppName = Updates(i).sAppName
                                sReportType = Updates(i).sReportType

                                sSQL = "SELECT *  FROM tblReportName WHERE Application_Name=" & moGlobalGen.QuotedString(sAppName) _
                                        & " AND ReportType=" & moGlobalGen.QuotedString(sReportType) & " AND SystemReport=" & moGlobalGen.QuotedString("Y")


                                ' A pair with no system report in the master copies nothing. Each
                                ' of its system reports is copied in turn under a new ID of its
                                ' own: its report-name row, then its detail rows.
                                dtMasterReportNames = oMasterDbComm.GetDataTableUsingDataReader(sSQL, "SourceData")
                                If dtMasterReportNames IsNot Nothing Then
                                    For Each drMaster In dtMasterReportNames.Rows
                                        lReportId = lReportId + 1
                                        'Get the Table Layout from Front End Database.
                                        sSQL = "SELECT * from tblReportName"
                                        ' The whole client tblReportName is loaded only to get a
                                        ' table with the client's columns to add the new row to;
                                        ' the same SELECT is passed to Save_To_Database with the
                                        ' changes.
                                        dtReportNames = oSsiDbComm.GetDataTableUsingDataReader(sSQL, "DestiData")
                                        If dtReportNames IsNot Nothing Then
                                            drCurReport = dtReportNames.NewRow

                                            ' Copying ItemArray assigns values by position, so the
                                            ' master and client tblReportName need the same
                                            ' columns in the same order.
                                            drCurReport.ItemArray = drMaster.ItemArray
                                            drCurReport(msField_ReportID) = lReportId
                                            ' The detail tables below are read from the master by
                                            ' this report's master ID.
                                            lOldReportId = CLng(drMaster(msField_ReportID))

                                            dtReportNames.Rows.Add(drCurReport)
                                            'Save Changes to the Database.
                                            oSsiDbComm.Save_To_Database(dtReportNames.GetChanges, sSQL)

                                            ' Detail rows are copied in this table order and are
                                            ' renumbered to the new ReportID, just as the
                                            ' report-name row is.
                                            For j = 0 To asUpadateTables.Length - 1

                                                sTableName = asUpadateTables(j)
                                                'First Get the Data from MasterDb for the ReportID 

                                                sSQL = "SELECT * FROM " & sTableName & " WHERE ReportID =" & lOldReportId

                                                dtMasterData = oMasterDbComm.GetDataTableUsingDataReader(sSQL, "TableData")

                                                If dtMasterData IsNot Nothing Then

                                                    'Get the Layout of Table from the FrontEnd.
                                                    sSQL = "SELECT * FROM " & sTableName
                                                    ' Loaded afresh for every report and table, so each
                                                    ' save holds only the rows added in this pass.
                                                    dtDestination = oSsiDbComm.GetDataTableUsingDataReader(sSQL, "DestiData")
                                                    If dtDestination IsNot Nothing Then
                                                        For Each drData In dtMasterData.Rows
                                                            drCurReport = dtDestination.NewRow
                                                            ' As with the report-name row, values go across by
                                                            ' column position.
                                                            drCurReport.ItemArray = drData.ItemArray
                                                            drCurReport(msField_ReportID) = lReportId
                                                            dtDestination.Rows.Add(drCurReport)
                                                        Next
                                                        'Save Changes to the Database.
                                                        oSsiDbComm.Save_To_Database(dtDestination.GetChanges, sSQL)
                                                    End If
                                                End If
                                            Next j
                                        End If
                                    Next
                                End If

                            Next i
                            'Here - We need to Check whether there is any duplicate default Reports exists..
                            sSQL = "SELECT COUNT(ReportName) as DefaultCount , ReportType FROM tblReportName WHERE IsDefault=" & moGlobalGen.QuotedString("Y") & " Group By ReportType"

                            ' Counts default reports per ReportType across all client reports,
                            ' system and user alike.
                            dtReportNames = oSsiDbComm.GetDataTableUsingDataReader(sSQL, "Data")
                            If dtReportNames IsNot Nothing Then
                                If dtReportNames.Rows.Count > 0 Then
                                    For i = 0 To dtReportNames.Rows.Count - 1
                                        iDefaultCount = moGlobalGen.CInt1(dtReportNames.Rows(i).Item("DefaultCount"))
                                        ' Only a count of exactly two is handled: the type's
                                        ' system reports lose their default flag, so a user
                                        ' default that sits beside a copied system default wins.
                                        ' Example: one user default and one copied system default
                                        ' give 2, and the system one is set to 'N'.
                                        If iDefaultCount = 2 Then
                                            sReportType = dtReportNames.Rows(i).Item(msField_ReportType)
                                            sSQL = "UPDATE tblReportName SET IsDefault=" & moGlobalGen.QuotedString("N") & _
                                                   " WHERE ReportType=" & moGlobalGen.QuotedString(sReportType) & " AND SystemReport=" & moGlobalGen.QuotedString("Y")
                                            oSsiDbComm.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                                        End If
                                    Next
                                End If
                            End If

                            ' Finds report types in which no report is the default.
                            sSQL = "SELECT DISTINCT ReportType FROM tblReportName WHERE ReportType NOT IN " & _
                                   " (SELECT ReportType FROM tblReportName WHERE IsDefault=" & moGlobalGen.QuotedString("Y") & " GROUP BY ReportType)"
                            dtReportNames = oSsiDbComm.GetDataTableUsingDataReader(sSQL, "Data")

                            If dtReportNames IsNot Nothing Then
                                If dtReportNames.Rows.Count > 0 Then
                                    For j = 0 To dtReportNames.Rows.Count - 1
                                        sReportType = dtReportNames.Rows(j).Item(msField_ReportType)
                                        ' Every system report of such a type becomes a default, so
                                        ' a type with several system reports can end up with more
                                        ' than one; a type with only user reports stays without a
                                        ' default.
                                        sSQL = "UPDATE tblReportName SET IsDefault=" & moGlobalGen.QuotedString("Y") & _
                                               " WHERE ReportType=" & moGlobalGen.QuotedString(sReportType) & " AND SystemReport=" & moGlobalGen.QuotedString("Y")
                                        oSsiDbComm.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                                    Next
                                End If
                            End If
                            ' Each applied update is written to the client with the master's
                            ' version. This raises the MAX read at the start of the next run, so
                            ' the same rows aren't copied again.
                            For k = 0 To iEnd - 1
                                sSQL = "INSERT INTO UpDatedReports(AppName,ReportType,UpdateVersion) VALUES(" & moGlobalGen.QuotedString(Updates(k).sAppName) & _
                                       "," & moGlobalGen.QuotedString(Updates(k).sReportType) & _
                                       "," & Updates(k).iVersion & ")"
                                oSsiDbComm.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                            Next

                        End If

                        'Now Update the Latest Value in Database..
                        sSQL = "UPDATE DBInfo SET DBValue =" & moGlobalGen.QuotedString(msReportDataVersion) & _
                               " WHERE DBKey=" & moGlobalGen.QuotedString(msConst_ReportDataVersion)

                        ' The ExecuteNonQuery result is taken as the number of rows changed; zero
                        ' means the key is missing, so the entry is inserted instead.
                        nUpdateCount = CLng(oSsiDbComm.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL))
                        If nUpdateCount = 0 Then
                            sSQL = "INSERT INTO DbInfo(DBKey,DBValue) VALUES(" & moGlobalGen.QuotedString(msConst_ReportDataVersion) & "," & moGlobalGen.QuotedString(msReportDataVersion) & ")"
                            oSsiDbComm.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                        End If

                        ' Reached only when the master query returned a table; it commits the
                        ' deletes, copies, default changes, applied-update records and version
                        ' entry together.
                        oSsiDbComm.CommitTrans()
                        bSuccess = True
                    End If
                End If
            End If

        Catch ex As Exception
            bSuccess = False

        Finally
            ' Closing the client connection also undoes its transaction when an error came before
            ' the commit.
            If Not oSsiDbComm Is Nothing Then oSsiDbComm.CloseConnection()
            If Not oMasterDbComm Is Nothing Then oMasterDbComm.CloseConnection()
            UpdateReportData = bSuccess
        End Try
    End Function

    ''' <summary>
    ''' Validates both paths, runs the schema step, then reads the client's ReportDataVersion entry.
    ''' Invalid paths give False with an empty version and the reason in msErrorMessage. A failed
    ''' schema step gives False and leaves sReportVersion unchanged. A missing key gives True with
    ''' an empty version.
    ''' </summary>
    Public Function GetReportDataVersion(ByRef sReportVersion As String) As Boolean
        Dim bReturn As Boolean = False
        Dim iFrontEndVersion As Single = 0.0
        Dim iMDBVersion As Single = 0.0
        Try
            If (ValidateMDBPaths()) Then

                If (UpdateSSIReportDB()) Then
                    sReportVersion = GetMDBReportVersion(False)
                    bReturn = True
                End If
            Else
                sReportVersion = ""
            End If
        Catch ex As Exception
            sReportVersion = ""
            moException.HandleException(ex)
        Finally
            GetReportDataVersion = bReturn
        End Try
    End Function

    ''' <summary>
    ''' Reads the master's ReportDataVersion and DBVersion entries without touching either schema,
    ''' though both paths must still be valid. An exception clears only sReportVersion.
    ''' </summary>
    Public Function GetMasterRptDataVersion(ByRef sReportVersion As String, ByRef sDBVersion As String) As Boolean

        Dim bReturn As Boolean = False
        Dim iFrontEndVersion As Single = 0.0
        Dim iMDBVersion As Single = 0.0
        Try
            If (ValidateMDBPaths()) Then

                sReportVersion = GetMDBReportVersion(True)
                sDBVersion = GetMDBDBVersion(True)
                bReturn = True
            Else
                sReportVersion = ""
                sDBVersion = ""
            End If
        Catch ex As Exception
            sReportVersion = ""
            moException.HandleException(ex)
        Finally
            GetMasterRptDataVersion = bReturn
        End Try
    End Function

    ''' <summary>
    ''' Pads a one-digit minor part with a leading zero so that versions compare correctly as
    ''' numbers: "7.9" becomes "7.09", which is below "7.10", whereas 7.9 would be above 7.1. Parts
    ''' worth ten or more and values without a dot stay as they are, and Nothing becomes an empty
    ''' string. Only the part's numeric value is tested, so "7.05" becomes "7.005", and when padding
    ''' applies any third part is dropped. An exception leaves the value unchanged.
    ''' </summary>
    Public Sub ChangeForCompare(ByRef sValue As String)
        Dim bReturn As Boolean = False
        Dim sMyVal As String = ""
        Dim asParts() As String
        Try
            If sValue IsNot Nothing Then
                asParts = sValue.Split(".")
                If asParts IsNot Nothing Then
                    If asParts.Length > 1 Then
                        If (moGlobalGen.CInt1(asParts(1)) <= 9) Then
                            sMyVal = "0" & asParts(1)
                            sValue = asParts(0) & "." & sMyVal
                        End If
                    End If
                End If
            Else
                sValue = ""
            End If
        Catch ex As Exception

        End Try
    End Sub
#Region "Private procedures"

    ''' <summary>
    ''' Brings the client schema up to msSSICurrentVersion. It returns False only when reading the
    ''' DBVersion entry reports an error or an exception occurs. It returns True when updating is
    ''' switched off, when the client won't open, when the paths are invalid, and whether or not the
    ''' upgrade itself succeeds.
    ''' </summary>
    Private Function UpdateSSIReportDB() As Boolean
        Dim bSuccess, bReturn, bDbUpdateRequired As Boolean
        Dim oSsiDbComm As PriroZo.cDatabase
        Dim sSQL As String = ""
        Dim sDBVersion As String
        Dim sTmpStr As String

        bReturn = True
        bSuccess = False
        sDBVersion = ""
        sTmpStr = ""
        oSsiDbComm = Nothing
        Try
            If mbUpdateDatabase Then
                oSsiDbComm = New PriroZo.cDatabase
                InitializaDatabase(oSsiDbComm, msClientMDBPath)
                With oSsiDbComm
                    If .OpenConnection Then
                        .BeginTrans()
                        bSuccess = True
                        'This part should only be done when dealing with Real Databases..Not when coming from
                        'Builder Page
                        If (ValidateMDBPaths()) Then
                            'Create DBInfo Table If Not Present..
                            If Not IsTablePresent(msTable_DbInfo) Then
                                ' Created through this connection, within its open transaction;
                                ' IsTablePresent checked for the table on a separate connection to
                                ' the same file.
                                sSQL = " CREATE TABLE DBInfo(DBKey TEXT(30) PRIMARY KEY NOT NULL,DBValue TEXT(50))"
                                .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                            End If

                            If bReturn Then
                                'Check whether Any Updated to DB Required at all.
                                ' Check versions as numbers and not strings!
                                sSQL = " SELECT DBValue FROM DBInfo WHERE DBKey=" & moGlobalGen.QuotedString(msConst_DBVersion)
                                sDBVersion = .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSQL)

                                ' Inconsistent version numbers casuses an error when
                                ' comparing version being loaded and version stored 
                                ' in database.  This makes them the same for
                                ' compare.
                                If (.ErrorMsg = "") Then
                                    ' Reached only when the read left the connection's ErrorMsg
                                    ' empty; any message there skips the upgrade and makes the
                                    ' method return False.
                                    sTmpStr = msSSICurrentVersion
                                    ChangeForCompare(sDBVersion)
                                    ChangeForCompare(sTmpStr)
                                    ' Example: a stored "6.5" becomes "6.05" and the constant
                                    ' "7.0" becomes "7.00"; 6.05 < 7.00, so an upgrade is needed.
                                    ' A stored "7.0" compares equal and nothing runs.
                                    If (moGlobalGen.CSng1("" & sDBVersion) < moGlobalGen.CSng1("" & sTmpStr)) Then
                                        bDbUpdateRequired = True
                                    End If
                                Else
                                    bReturn = False
                                End If
                            End If 'End of bReturn - It Can be proceed..

                            ' The table made and the version read are committed before the upgrade,
                            ' whose steps open connections of their own.
                            .CommitTrans()
                            .CloseConnection()

                            If bReturn Then
                                If bDbUpdateRequired Then
                                    'Update DBVersion to Database.
                                    sTmpStr = msSSICurrentVersion
                                    ChangeForCompare(sDBVersion)
                                    ChangeForCompare(sTmpStr)
                                    If (moGlobalGen.CSng1("" & sDBVersion) < moGlobalGen.CSng1("" & sTmpStr)) Then
                                        ' Its result isn't checked. If it fails, DBVersion stays
                                        ' below the target and the upgrade is tried again on the
                                        ' next call.
                                        Call UpdateToVersionSeven()
                                    End If
                                End If
                            End If

                        End If
                    End If 'If .OpenConnection Then
                End With
            End If

        Catch ex As Exception
            bReturn = False
        Finally
            ' Still open only when the paths are invalid or an error came before the commit; closing
            ' it undoes the uncommitted transaction.
            If Not oSsiDbComm Is Nothing Then oSsiDbComm.CloseConnection()
            UpdateSSIReportDB = bReturn
        End Try
    End Function

    ''' <summary>
    ''' Runs the version 7 step, then stamps the new version and date. The stamp is written only
    ''' when tblPositions already exists or was just created, so a failed table step leaves the old
    ''' version in place.
    ''' </summary>
    Private Function UpdateToVersionSeven() As Boolean
        Dim bReturn As Boolean = False
        Try
            bReturn = AddTbLPositions()
            If bReturn Then

                bReturn = UpdateDatabaseVersion(msSSICurrentVersion)
            End If

        Catch ex As Exception
            bReturn = False
        Finally
            UpdateToVersionSeven = bReturn
        End Try
    End Function

    ''' <summary>
    ''' True when tblPositions already exists, in which case no connection is opened, or when it was
    ''' created without an error message. False when the connection fails, the create reports an
    ''' error or an exception occurs.
    ''' </summary>
    Private Function AddTbLPositions() As Boolean
        Dim bReturn As Boolean
        Dim sSQL As String = ""
        Dim oSsiDbComm As PriroZo.cDatabase
        Try
            oSsiDbComm = New PriroZo.cDatabase
            InitializaDatabase(oSsiDbComm, msClientMDBPath)
            With oSsiDbComm
                If Not IsTablePresent(msTable_tblPositions) Then
                    If .OpenConnection Then
                        ' The key spans report, section and position, so each position code is
                        ' unique within one section of one report.
                        sSQL = " CREATE TABLE tblPositions( ReportId Number,SectionId Number, " & _
                               " PositionOnReport TEXT(2), PRIMARY KEY (ReportId,SectionId,PositionOnReport))"

                        .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                        If .ErrorMsg = "" Then

                            bReturn = True
                        Else
                            bReturn = False
                        End If
                        .CloseConnection()
                    End If
                Else
                    bReturn = True
                End If
            End With
        Catch ex As Exception
            bReturn = False
        Finally
            AddTbLPositions = bReturn
        End Try
    End Function
    ''' <summary>
    ''' Tests for a table by selecting all its rows on a new client connection. True only when
    ''' GetDataSet returns a set holding at least one table; a failed connection, a set with no
    ''' tables or an exception gives False. The whole table is read, so the check costs as much as
    ''' the table is large.
    ''' </summary>
    Private Function IsTablePresent(ByVal sTableNameToCheck As String) As Boolean

        Dim bReturn As Boolean = False

        Dim oSsiDbComm As PriroZo.cDatabase
        Dim mySQL As String = ""
        Dim oDataSet As System.Data.DataSet
        Try
            oSsiDbComm = New PriroZo.cDatabase
            InitializaDatabase(oSsiDbComm, msClientMDBPath)
            With oSsiDbComm
                If .OpenConnection Then
                    mySQL = "SELECT * FROM " & sTableNameToCheck
                    oDataSet = New System.Data.DataSet
                    oDataSet = .GetDataSet(mySQL, "Data")

                    If oDataSet IsNot Nothing Then
                        If oDataSet.Tables.Count <> 0 Then
                            bReturn = True
                        End If
                    End If
                    .CloseConnection()
                End If
            End With

        Catch ex As Exception
            bReturn = False
        Finally
            oSsiDbComm = Nothing
            IsTablePresent = bReturn
        End Try
    End Function

    ''' <summary>
    ''' Writes sUpdateVersion under DBVersion and today's date under DBDate, each by updating the
    ''' key and inserting it when no row changed. It uses its own connection with no transaction,
    ''' and returns True once the connection opened and all statements were issued; their individual
    ''' outcomes aren't checked.
    ''' </summary>
    Private Function UpdateDatabaseVersion(ByVal sUpdateVersion As String) As Boolean
        Dim bReturn As Boolean = False
        Dim lRecordesAffected As Long
        Dim sSQL As String = ""
        Dim oSsiDbComm As PriroZo.cDatabase
        Try
            oSsiDbComm = New PriroZo.cDatabase
            InitializaDatabase(oSsiDbComm, msClientMDBPath)

            With oSsiDbComm
                If .OpenConnection Then
                    sSQL = "UPDATE DBInfo SET DBValue = " & moGlobalGen.QuotedString(sUpdateVersion) & _
                           " WHERE DBKey = '" & msConst_DBVersion & "'"

                    lRecordesAffected = moGlobalGen.CLng1(.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL))
                    If lRecordesAffected = 0 Then
                        sSQL = "INSERT INTO DBInfo( DBKey ,DBValue) VALUES(" & moGlobalGen.QuotedString(msConst_DBVersion) & "," & moGlobalGen.QuotedString(sUpdateVersion) & ")"
                        .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                    End If
                    sSQL = "UPDATE DBInfo SET DBValue = " & moGlobalGen.QuotedString(Today.Date) & _
                           " WHERE DBKey = '" & msConst_DBDate & "'"

                    lRecordesAffected = moGlobalGen.CLng1(.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL))
                    If lRecordesAffected = 0 Then
                        sSQL = "INSERT INTO DBInfo( DBKey ,DBValue) VALUES(" & moGlobalGen.QuotedString(msConst_DBDate) & "," & moGlobalGen.QuotedString(Today.Date) & ")"
                        .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                    End If
                    bReturn = True
                    .CloseConnection()
                End If
            End With

        Catch ex As Exception
            bReturn = False
        Finally
            UpdateDatabaseVersion = bReturn
        End Try
    End Function
#Region "Get the DBVersion from MDB"
    ''' <summary>
    ''' Reads the ReportDataVersion entry from the client, or from the master when bForMasterMBD is
    ''' True. Returns an empty string when the key is missing, the connection fails or an exception
    ''' occurs.
    ''' </summary>
    Private Function GetMDBReportVersion(ByVal bForMasterMBD As Boolean) As String

        Dim oSsiDb As PriroZo.cDatabase = Nothing
        Dim bDBConnected As Boolean = False
        Dim sSQL As String = ""
        Dim sReportVersion As String = ""
        Dim oDataReader As IDataReader = Nothing

        Try
            sSQL = "SELECT DBVALUE FROM DBINFO WHERE DBKEY=" & moGlobalGen.QuotedString(msConst_ReportDataVersion)
            If bForMasterMBD = False Then
                InitializaDatabase(oSsiDb, msClientMDBPath)
            Else
                InitializaDatabase(oSsiDb, msMasterMDBPath)
            End If

            If oSsiDb.OpenConnection Then
                ' Marks a connection that is open and not yet closed, so Finally closes it only
                ' when an exception came between the open and the normal close.
                bDBConnected = True
                oDataReader = oSsiDb.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteReader, sSQL)
                If oDataReader IsNot Nothing Then
                    If oDataReader.Read Then
                        sReportVersion = "" & oDataReader("DBVALUE")
                    End If
                    'Always close the DataReader
                    oDataReader.Close()
                    oDataReader = Nothing
                End If
                oSsiDb.CloseConnection()
                bDBConnected = False
            End If
        Catch ex As Exception
            sReportVersion = ""
            moException.HandleException(ex)
        Finally
            If bDBConnected = True Then
                oSsiDb.CloseConnection()
            End If
            oSsiDb = Nothing
            GetMDBReportVersion = sReportVersion
        End Try
    End Function

    ''' <summary>
    ''' Works as GetMDBReportVersion does but reads the DBVersion entry, the schema version, instead
    ''' of the report data version.
    ''' </summary>
    Private Function GetMDBDBVersion(ByVal bForMasterMBD As Boolean) As String

        Dim oSsiDb As PriroZo.cDatabase = Nothing
        Dim bDBConnected As Boolean = False
        Dim sSQL As String = ""
        Dim sReportVersion As String = ""
        Dim oDataReader As IDataReader = Nothing

        Try
            sSQL = "SELECT DBVALUE FROM DBINFO WHERE DBKEY=" & moGlobalGen.QuotedString(msConst_DBVersion)

            If bForMasterMBD = False Then
                InitializaDatabase(oSsiDb, msClientMDBPath)
            Else
                InitializaDatabase(oSsiDb, msMasterMDBPath)
            End If

            If oSsiDb.OpenConnection Then
                bDBConnected = True
                oDataReader = oSsiDb.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteReader, sSQL)
                If oDataReader IsNot Nothing Then
                    If oDataReader.Read Then
                        sReportVersion = "" & oDataReader("DBVALUE")
                    End If
                    'Always close the DataReader
                    oDataReader.Close()
                    oDataReader = Nothing
                End If
                oSsiDb.CloseConnection()
                bDBConnected = False
            End If
        Catch ex As Exception
            sReportVersion = ""
            moException.HandleException(ex)
        Finally
            If bDBConnected = True Then
                oSsiDb.CloseConnection()
            End If
            oSsiDb = Nothing
            GetMDBDBVersion = sReportVersion
        End Try
    End Function
#End Region
#End Region


End Class
