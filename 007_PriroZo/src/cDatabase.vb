' Keeps one database connection of a chosen kind (Access through OLE DB, SQL Server through
' SqlClient, or Oracle through OLE DB) and runs queries, table loads, saves and transactions on
' it. Callers set DatabaseType and the matching connection properties, then call OpenConnection,
' which validates them, fills in a provider and builds the connection string before opening. They
' then use GetDataSet, GetDataTableUsingDataReader, ExecuteQuery or Save_To_Database, optionally
' between BeginTrans and CommitTrans or RollbackTrans, and finish with CloseConnection. The query
' and save methods branch on muDataSourceType and, while mbBeginTrans is set, attach their
' commands to that kind's pending transaction. Most methods catch errors instead of rethrowing
' them, store the text in msErrorMsg for ErrorMsg, and pass the exception to the shared
' cException; the Reader_GetFieldValue overloads convert reader columns into typed ByRef
' variables.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data
Imports System.IO

''' <summary>
''' The ComClass attribute exposes the class to COM under the three fixed GUIDs declared below, so
''' registered COM clients find the same class, interface and event interface each time.
''' </summary>
<ComClass(cDatabase.ClassId, cDatabase.InterfaceId, cDatabase.EventsId)> _
Public Class cDatabase

#Region "COM GUIDs"

    ''' <summary>
    ''' Class, interface and events GUIDs for ComClass; changing any of them gives the class a new
    ''' COM identity that existing registrations no longer match.
    ''' </summary>
    Public Const ClassId As String = "022DFB68-803D-48a4-B9DD-2C89356509F5"
    Public Const InterfaceId As String = "5C1BA97B-2FD9-4e1f-ACD5-898A1CFC80D2"
    Public Const EventsId As String = "E72BE246-1536-4e12-8A2E-64AF075C1A1B"

#End Region

#Region "Class members and properties"

    Private msSQLLoginId As String
    Private msSQLPassword As String
    Private msLoginId As String
    Private msPassword As String
    Private msDatabasePassword As String
    ''' <summary>
    ''' Selects the connection, transaction and branch that the connection and query methods use.
    ''' The constructor sets NotSet, which ValidateReqProperties rejects, so nothing can open until
    ''' DatabaseType is assigned.
    ''' </summary>
    Private muDataSourceType As mCommonGlobals.DataSourceType
    Private mbSQLExpress As Boolean
    Private msDATABASENAME As String
    Private mbTrustedConn As Boolean
    Private msMDBPath As String
    ''' <summary>
    ''' When False, ValidateReqProperties refuses an Access file that carries the read-only
    ''' attribute; setting it True through OpenConnectionToReadData skips that check.
    ''' </summary>
    Private mbOpenDBToRead As Boolean
    ''' <summary>
    ''' Provider written into the OLE DB connection strings. ValidateReqProperties may overwrite it
    ''' before PrepareConnection reads it, so after OpenConnection its value can differ from what
    ''' was assigned.
    ''' </summary>
    Private msProvider As String
    Private msDatabaseServer As String
    ''' <summary>
    ''' Text of the last failure. GetDataSet, ExecuteQuery, ValidateReqProperties and
    ''' GetDataTableUsingDataReader clear it on entry; the other methods only overwrite it when they
    ''' fail.
    ''' </summary>
    Private msErrorMsg As String
    ''' <summary>
    ''' Each data source kind has its own connection and transaction fields; only the pair for the
    ''' current muDataSourceType is created and used.
    ''' </summary>
    Private moAccessConn As OleDb.OleDbConnection
    Private moSQLConnection As SqlConnection
    ''' <summary>
    ''' Set only after the provider's Open call returns, and cleared by CloseConnection or by a
    ''' failed open. While it is True, OpenConnection returns True at once without reopening.
    ''' </summary>
    Private mbConnectionOpen As Boolean
    Private mbWriteToLog As Boolean
    Private mbShowMessage As Boolean
    Private miTimeOutSeconds As Integer
    ''' <summary>
    ''' Shared error handler. Its WriteToLog flag decides whether failure messages end with the log
    ''' file path, and every Catch block in the class passes its exception to HandleException.
    ''' DatabaseException replaces the whole object.
    ''' </summary>
    Private moException As New cException
    Private msSQL As String
    Private moAccessTransaction As OleDb.OleDbTransaction
    Private moSQLTransaction As SqlTransaction
    ''' <summary>
    ''' True from a successful BeginTrans until CommitTrans, RollbackTrans or CloseConnection. While
    ''' it is True, the query and save methods give their commands the transaction of the current
    ''' kind.
    ''' </summary>
    Private mbBeginTrans As Boolean
    ''' <summary>
    ''' Conversion helper behind the Reader_GetFieldValue overloads (CLng1, CSng1, cDate1, CInt1,
    ''' cBool1).
    ''' </summary>
    Private moGlobalGen As New cGlobalGen


    ''' <summary>
    ''' Raised by OnRowUpdated once for each inserted row while Save_To_Database saves to Access. It
    ''' carries that row and the identity value read back after the row's INSERT, so a handler can
    ''' store the new key in the row.
    ''' </summary>
    Public Event IdentityGenerated(ByVal oDataRow As DataRow, ByVal iIdentityValue As Integer)


    ''' <summary>
    ''' A new instance holds no connection. DatabaseType must be set before OpenConnection, because
    ''' NotSet fails validation with the message from GetLangString(8).
    ''' </summary>
    Public Sub New()
        MyBase.New()
        muDataSourceType = mCommonGlobals.DataSourceType.NotSet
        mbConnectionOpen = False
    End Sub


    Public Property LoginId() As String
        Get
            LoginId = msLoginId
        End Get
        Set(ByVal Value As String)
            msLoginId = Value
        End Set
    End Property


    Public Property Password() As String

        Get
            Password = msPassword
        End Get

        Set(ByVal Value As String)
            msPassword = Value
        End Set

    End Property


    ''' <summary>
    ''' Used only in SQL Server connection strings, and only when TrustedConnection is False. In
    ''' that case validation requires it to be non-empty, while SQLPassword may be empty.
    ''' </summary>
    Public Property SQLLoginId() As String
        Get
            SQLLoginId = msSQLLoginId
        End Get
        Set(ByVal Value As String)
            msSQLLoginId = Value
        End Set
    End Property


    Public Property SQLPassword() As String
        Get
            SQLPassword = msSQLPassword
        End Get
        Set(ByVal Value As String)
            msSQLPassword = Value
        End Set
    End Property


    ''' <summary>
    ''' Set this before OpenConnection and leave it unchanged until CloseConnection, because the
    ''' connection, query and transaction methods pick their connection from its current value.
    ''' </summary>
    Public Property DatabaseType() As mCommonGlobals.DataSourceType
        Get
            DatabaseType = muDataSourceType
        End Get
        Set(ByVal Value As mCommonGlobals.DataSourceType)
            muDataSourceType = Value
        End Set
    End Property


    ''' <summary>
    ''' Switches PrepareConnection to the form that writes Integrated Security=SSPI. When
    ''' TrustedConnection is False, the credentials and Trusted_Connection=No are appended after it.
    ''' </summary>
    Public Property SQLExpress() As Boolean
        Get
            SQLExpress = mbSQLExpress
        End Get
        Set(ByVal Value As Boolean)
            mbSQLExpress = Value
        End Set
    End Property


    ''' <summary>
    ''' Initial Catalog for SQL Server; validation fails when it is empty.
    ''' </summary>
    Public Property DatabaseName() As String
        Get
            DatabaseName = msDATABASENAME
        End Get
        Set(ByVal Value As String)
            msDATABASENAME = Value
        End Set
    End Property


    ''' <summary>
    ''' Access only. When it is non-empty, PrepareConnection adds it as the Jet OLEDB:Database
    ''' Password key; otherwise the key is left out.
    ''' </summary>
    Public Property DatabasePassword() As String
        Get
            DatabasePassword = msDatabasePassword
        End Get
        Set(ByVal Value As String)
            msDatabasePassword = Value
        End Set
    End Property


    ''' <summary>
    ''' For SQL Server, True writes Trusted_Connection=Yes in the non-Express form and drops the
    ''' login requirement. False requires SQLLoginId and sends uid and pwd.
    ''' </summary>
    Public Property TrustedConnection() As Boolean
        Get
            TrustedConnection = mbTrustedConn
        End Get
        Set(ByVal Value As Boolean)
            mbTrustedConn = Value
        End Set
    End Property


    ''' <summary>
    ''' True marks the Access file as only being read, so validation accepts a file with the
    ''' read-only attribute.
    ''' </summary>
    Public WriteOnly Property OpenConnectionToReadData() As Boolean
        Set(ByVal Value As Boolean)
            mbOpenDBToRead = Value
        End Set
    End Property


    ''' <summary>
    ''' Write-only. While True, a failed command is not written to the log file (gsLogFilePath).
    ''' </summary>
    Public WriteOnly Property DoNotWriteLogToLogFile() As Boolean
        Set(ByVal Value As Boolean)
            ' The flag is stored on the current moException object. Assigning DatabaseException
            ' afterwards replaces that object, and the setting made here no longer applies.
            moException.WriteToLog = Not Value
        End Set
    End Property


    ''' <summary>
    ''' Access file path. Validation requires it to be non-empty and to name an existing file,
    ''' checked with Dir.
    ''' </summary>
    Public Property MDBPath() As String
        Get
            MDBPath = msMDBPath
        End Get
        Set(ByVal Value As String)
            msMDBPath = Value
        End Set
    End Property


    ''' <summary>
    ''' Validation can change this value. For SQL Server an empty value becomes SQLOLEDB, and for
    ''' Oracle it is always replaced by MSDAORA.
    ''' </summary>
    Public Property ProviderString() As String
        Get
            ProviderString = msProvider
        End Get
        Set(ByVal Value As String)
            msProvider = Value
        End Set
    End Property


    Public Property DatabaseServer() As String
        Get
            DatabaseServer = msDatabaseServer
        End Get
        Set(ByVal Value As String)
            msDatabaseServer = Value
        End Set
    End Property


    ''' <summary>
    ''' After a failed call this holds the message; when logging is on, it also contains the
    ''' GetLangString(2) text and gsLogFilePath on a new line. Several branches report failure with
    ''' it empty, so an empty value does not prove success.
    ''' </summary>
    Public ReadOnly Property ErrorMsg() As String
        Get
            ErrorMsg = msErrorMsg
        End Get
    End Property


    Public ReadOnly Property AccessConnection() As OleDb.OleDbConnection
        Get
            If mbConnectionOpen = True Then
                If moAccessConn.State = ConnectionState.Open Then
                    Return moAccessConn
                End If
            End If
            ' Also reached when the connection is not open, so this can return a closed
            ' connection, or Nothing before the first Access OpenConnection. SqlConnection and
            ' OracleConnection return Nothing in those cases.
            Return moAccessConn
        End Get
    End Property


    ''' <summary>
    ''' Returns the SQL Server connection only after OpenConnection has succeeded and while the
    ''' connection reports Open; otherwise it returns Nothing.
    ''' </summary>
    Public ReadOnly Property SqlConnection() As SqlConnection
        Get
            Dim oConnection As SqlConnection = Nothing

            If mbConnectionOpen = True Then
                If moSQLConnection.State = ConnectionState.Open Then
                    oConnection = moSQLConnection
                End If
            End If

            SqlConnection = oConnection
        End Get
    End Property


    Public Property TimeOutSeconds() As Boolean
        Get
            ' The Boolean round-trips through the Integer field. Setting True stores CInt(True) =
            ' -1 and False stores 0; the getter returns True for any non-zero value.
            TimeOutSeconds = CBool(miTimeOutSeconds)
        End Get
        Set(ByVal Value As Boolean)
            miTimeOutSeconds = CInt(Value)
        End Set
    End Property


    ''' <summary>
    ''' Replaces the handler used for all later failures. The new object's WriteToLog then decides
    ''' the log suffix, and DoNotWriteLogToLogFile settings made on the old object are lost.
    ''' </summary>
    Public WriteOnly Property DatabaseException() As cException
        Set(ByVal Value As cException)
            moException = Value
        End Set
    End Property


    ''' <summary>
    ''' Follows the same rule as SqlConnection: the Oracle connection is returned only when opened
    ''' here and in the Open state, otherwise Nothing.
    ''' </summary>
    Public ReadOnly Property OracleConnection() As OleDb.OleDbConnection
        Get
            Dim oConnection As OleDb.OleDbConnection = Nothing

            If mbConnectionOpen = True Then
                If moOracleConnection.State = ConnectionState.Open Then
                    oConnection = moOracleConnection
                End If
            End If

            OracleConnection = oConnection
        End Get
    End Property

    ''' <summary>
    ''' Oracle connection and transaction, created by PrepareConnection and BeginTrans when
    ''' DatabaseType is Oracle.
    ''' </summary>
    Private moOracleConnection As OleDb.OleDbConnection
    Private moOracleTransaction As OleDb.OleDbTransaction
    Private msOracleLoginId As String
    Private msOraclePassword As String
    Private msOracleDataSource As String

    ''' <summary>
    ''' DATA SOURCE for Oracle. Validation fails on an empty value with the same message as a
    ''' missing SQL Server name.
    ''' </summary>
    Public Property OracleDatasource() As String
        Get
            OracleDatasource = msOracleDataSource
        End Get
        Set(ByVal Value As String)
            msOracleDataSource = Value
        End Set
    End Property

    ''' <summary>
    ''' USER ID for Oracle. It is required, while OraclePassword may be empty.
    ''' </summary>
    Public Property OracleLoginId() As String
        Get
            OracleLoginId = msOracleLoginId
        End Get
        Set(ByVal Value As String)
            msOracleLoginId = Value
        End Set
    End Property


    Public Property OraclePassword() As String
        Get
            OraclePassword = msOraclePassword
        End Get
        Set(ByVal Value As String)
            msOraclePassword = Value
        End Set
    End Property


#End Region

#Region "Public Functions"


    ''' <summary>
    '''  Gets a dataset
    ''' </summary>
    Public Function GetDataSet(ByVal sSql As String, ByVal sTableName As String) As DataSet

        Dim moDataAdapter As OleDb.OleDbDataAdapter
        Dim moSqlDataAdapter As SqlDataAdapter
        Dim moOracleDataAdapter As OleDb.OleDbDataAdapter
        ' A fresh DataSet is built for each call, so the table that Fill creates is always
        ' Tables(0) when FillSchema runs.
        Dim moDataSet As New DataSet
        Dim moReturnDataSet As DataSet = Nothing

        Try

            ' Cleared here, so a Nothing result with an empty ErrorMsg means the connection was
            ' missing or not open, or the type was unset, rather than a failed query.
            msErrorMsg = ""
            ' At most one branch matches. Each branch needs its connection object to exist and be
            ' Open; otherwise control falls through to return Nothing.
            If muDataSourceType = DataSourceType.Access Then
                If Not moAccessConn Is Nothing Then
                    If moAccessConn.State = ConnectionState.Open Then
                        moDataAdapter = New OleDb.OleDbDataAdapter(sSql, moAccessConn)
                        ' AddWithKey brings primary key information into the table during Fill, so
                        ' Rows.Find works on the key columns.
                        moDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
                        'transaction processing
                        If mbBeginTrans = True Then
                            ' ADO.NET refuses to run a command on a connection with a pending
                            ' local transaction unless the command carries that transaction, so it
                            ' is assigned before Fill.
                            moDataAdapter.SelectCommand.Transaction = moAccessTransaction
                        End If
                        ' Fill leaves the already open connection open after reading and names the
                        ' first result table sTableName.
                        moDataAdapter.Fill(moDataSet, sTableName)
                        ' FillSchema with Mapped applies the adapter's table mappings and adds
                        ' column settings such as AllowDBNull, MaxLength and ReadOnly to the table
                        ' just filled.
                        moDataAdapter.FillSchema(moDataSet.Tables(0), _
                                                 SchemaType.Mapped)
                        Return moDataSet
                    End If
                End If
            End If

            If muDataSourceType = DataSourceType.SQLServer Then
                If Not moSQLConnection Is Nothing Then
                    If moSQLConnection.State = ConnectionState.Open Then
                        moSqlDataAdapter = New SqlClient.SqlDataAdapter(sSql, _
                                                                        moSQLConnection)
                        moSqlDataAdapter.MissingSchemaAction = _
                            MissingSchemaAction.AddWithKey
                        'transaction processing
                        If mbBeginTrans = True Then
                            moSqlDataAdapter.SelectCommand.Transaction = moSQLTransaction
                        End If
                        moSqlDataAdapter.Fill(moDataSet, sTableName)
                        moSqlDataAdapter.FillSchema(moDataSet.Tables(0), _
                                                    SchemaType.Mapped)
                        Return moDataSet
                    End If
                End If
            End If
            ' Repeats the Access steps using the Oracle connection and transaction.
            If muDataSourceType = DataSourceType.Oracle Then
                If Not moOracleConnection Is Nothing Then
                    If moOracleConnection.State = ConnectionState.Open Then
                        moOracleDataAdapter = New OleDb.OleDbDataAdapter(sSql, moOracleConnection)
                        moOracleDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
                        'transaction processing
                        If mbBeginTrans = True Then
                            moOracleDataAdapter.SelectCommand.Transaction = moOracleTransaction
                        End If
                        moOracleDataAdapter.Fill(moDataSet, sTableName)
                        moOracleDataAdapter.FillSchema(moDataSet.Tables(0), SchemaType.Mapped)
                        Return moDataSet
                    End If

                End If
            End If


        Catch ex As Exception
            ' On failure the message is GetLangString(78). When logging is on, a space,
            ' GetLangString(2), a line break and gsLogFilePath are appended. The other Catch
            ' blocks build their messages the same way, each with its own number.
            msErrorMsg = GetLangString(78)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & " " & _
                             GetLangString(2) & vbNewLine & _
                             gsLogFilePath
            End If
            moException.HandleException(ex)

        End Try

        ' Reached when no branch returned: an unset type, a missing or closed connection, or a
        ' caught exception. In each case the caller gets Nothing.
        Return moReturnDataSet


    End Function


    ''' <summary>
    '''  Saves to the database, given a datatable
    ''' </summary>
    Public Function Save_To_Database(ByVal oDataTable As DataTable, _
                                     ByVal sSelectSql As String) As Boolean

        Dim moInsertCommand As New OleDb.OleDbCommand

        Dim moCommandBuilder As OleDb.OleDbCommandBuilder
        Dim moCmdSelect As OleDb.OleDbCommand
        Dim moSqlCmdSelect As SqlClient.SqlCommand
        Dim moSqlCommandBuilder As SqlClient.SqlCommandBuilder
        Dim moOleDbCommand As New OleDbCommand
        Dim moSqlDbCommand As New SqlCommand
        Dim moUpdateCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim moUpdateOleDbCommand As OleDb.OleDbCommand = New OleDb.OleDbCommand

        Dim moOracleSelectCommand As OleDb.OleDbCommand
        Dim moOracleCommandBuilder As OleDb.OleDbCommandBuilder
        Dim moOracleUpdateCommand As OleDb.OleDbCommand = New OleDb.OleDbCommand


        Try

            ' Starts as False, so an unmatched type or a missing or closed connection returns
            ' False. msErrorMsg is not cleared here and may still hold an earlier message.
            Save_To_Database = False
            If muDataSourceType = DataSourceType.Access Then
                If Not moAccessConn Is Nothing Then
                    If moAccessConn.State = ConnectionState.Open Then
                        ' The select command tells the command builder which table and columns to
                        ' write. It must return the primary key or a unique column, because the
                        ' builder derives the WHERE clauses of UPDATE and DELETE from it.
                        moCmdSelect = New OleDb.OleDbCommand(sSelectSql, _
                                                             moAccessConn)
                        'transaction processing
                        If mbBeginTrans = True Then
                            moCmdSelect.Transaction = moAccessTransaction
                        End If
                        Dim SqlDBAdap As New OleDbDataAdapter
                        ' Only the Access branch listens for RowUpdated, so IdentityGenerated is
                        ' raised for Access inserts only.
                        AddHandler SqlDBAdap.RowUpdated, _
                            New OleDbRowUpdatedEventHandler(AddressOf OnRowUpdated)
                        SqlDBAdap.SelectCommand = moCmdSelect
                        moCommandBuilder = New OleDb.OleDbCommandBuilder(SqlDBAdap)
                        ' Brackets around table and column names let names with spaces or reserved
                        ' words appear in the generated SQL.
                        moCommandBuilder.QuotePrefix = "["
                        moCommandBuilder.QuoteSuffix = "]"
                        ' Requesting the update command makes the builder generate it now, so the
                        ' transaction can be set on it before Update runs.
                        moOleDbCommand = moCommandBuilder.GetUpdateCommand
                        'transaction processing
                        If mbBeginTrans = True Then
                            moOleDbCommand.Transaction = moAccessTransaction
                        End If
                        ' Update sends one INSERT, UPDATE or DELETE for each changed row according
                        ' to its RowState, and accepts the changes of each row that succeeds. An
                        ' UPDATE or DELETE that matches no record throws a concurrency exception;
                        ' the Catch turns it into False, and rows already written stay in the
                        ' database unless a transaction is rolled back.
                        SqlDBAdap.Update(oDataTable)
                        ' True is returned only after Update finished without an exception.
                        Save_To_Database = True
                    End If
                End If
            End If

            If muDataSourceType = DataSourceType.SQLServer Then
                If Not moSQLConnection Is Nothing Then
                    If moSQLConnection.State = ConnectionState.Open Then
                        moSqlCmdSelect = New SqlClient.SqlCommand(sSelectSql, _
                            moSQLConnection)
                        'transaction processing
                        If mbBeginTrans = True Then
                            moSqlCmdSelect.Transaction = moSQLTransaction
                        End If
                        Dim SqlDBAdap As New SqlDataAdapter
                        SqlDBAdap.SelectCommand = moSqlCmdSelect
                        moSqlCommandBuilder = New SqlCommandBuilder(SqlDBAdap)
                        moSqlCommandBuilder.QuotePrefix = "["
                        moSqlCommandBuilder.QuoteSuffix = "]"

                        moUpdateCommand = moSqlCommandBuilder.GetUpdateCommand
                        'transaction processing
                        If mbBeginTrans = True Then
                            moUpdateCommand.Transaction = moSQLTransaction
                        End If
                        SqlDBAdap.Update(oDataTable)
                        Save_To_Database = True
                    End If
                End If
            End If
            ' The Oracle branch sets no bracket prefix or suffix, so the builder's default quoting
            ' applies.
            If muDataSourceType = DataSourceType.Oracle Then
                If Not moOracleConnection Is Nothing Then
                    If moOracleConnection.State = ConnectionState.Open Then
                        moOracleSelectCommand = New OleDb.OleDbCommand(sSelectSql, moOracleConnection)
                        'transaction processing
                        If mbBeginTrans = True Then
                            moOracleSelectCommand.Transaction = moOracleTransaction
                        End If
                        Dim oleDBAdap As New OleDbDataAdapter
                        oleDBAdap.SelectCommand = moOracleSelectCommand
                        moOracleCommandBuilder = New OleDbCommandBuilder(oleDBAdap)
                        moOracleUpdateCommand = moOracleCommandBuilder.GetUpdateCommand
                        'transaction processing
                        If mbBeginTrans = True Then
                            moOracleUpdateCommand.Transaction = moOracleTransaction
                        End If
                        oleDBAdap.Update(oDataTable)
                        Save_To_Database = True
                    End If
                End If
            End If

        Catch ex As Exception
            Save_To_Database = False
            ' The message is GetLangString(22); here the log text follows a line break rather than
            ' a space.
            msErrorMsg = GetLangString(22)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & vbNewLine & _
                             GetLangString(2) & vbNewLine & _
                             gsLogFilePath
            End If
            moException.HandleException(ex)

        End Try

    End Function


    ''' <summary>
    '''  Prepares the connection.
    ''' </summary>
    Private Function PrepareConnection() As Boolean

        Try

            Dim sConnectionStr As String = ""
            PrepareConnection = False

            ' Validation runs first because it reports missing values and fills msProvider, which
            ' the Access and Oracle strings include.
            If ValidateReqProperties() = True Then

                If muDataSourceType = DataSourceType.Access Then
                    ' A new connection object is built on each call. OpenConnection calls this
                    ' only while no connection is marked open.
                    moAccessConn = New OleDb.OleDbConnection

                    ' Example: provider Jet 4.0, MDBPath data.mdb and a database password give
                    ' "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=data.mdb;Jet OLEDB:Database
                    ' Password=" followed by DatabasePassword and ";".
                    sConnectionStr = "Provider=" & msProvider & ";"

                    If msDatabasePassword <> "" Then
                        sConnectionStr = sConnectionStr & _
                            "Data Source=" & msMDBPath & ";"
                        sConnectionStr = sConnectionStr & _
                            "Jet OLEDB:Database Password=" & _
                            msDatabasePassword & ";"
                    Else
                        sConnectionStr = sConnectionStr & _
                            "Data Source=" & msMDBPath & ";"
                    End If

                    moAccessConn.ConnectionString = sConnectionStr

                ElseIf muDataSourceType = DataSourceType.SQLServer Then

                    ' The SqlClient connection string is built without msProvider.
                    moSQLConnection = New SqlConnection


                    ' The Express form always writes Integrated Security=SSPI. With
                    ' TrustedConnection False, Trusted_Connection=No (a synonym of that key) comes
                    ' later in the string, and SqlClient uses the last value given for a repeated
                    ' key, so the SQL login is used.
                    If mbSQLExpress = True Then
                        sConnectionStr = sConnectionStr & _
                            "Data Source=" & msDatabaseServer & ";"
                        sConnectionStr = sConnectionStr & _
                            "Integrated Security=SSPI;Persist Security Info=False;"
                        sConnectionStr = sConnectionStr & _
                            "Initial Catalog=" & msDATABASENAME & ";"
                        If mbTrustedConn = False Then
                            sConnectionStr = sConnectionStr & _
                                "uid=" & msSQLLoginId & ";"
                            sConnectionStr = sConnectionStr & _
                                "pwd=" & msSQLPassword & ";"
                            sConnectionStr = sConnectionStr & _
                                "Trusted_Connection=No;"
                        End If

                    Else


                        ' Example: server srv, database Sales, TrustedConnection False and
                        ' SQLLoginId app give "Data Source=srv;Initial Catalog=Sales;uid=app;pwd="
                        ' followed by the password and ";Trusted_Connection=No;".
                        sConnectionStr = sConnectionStr & _
                            "Data Source=" & msDatabaseServer & ";"
                        sConnectionStr = sConnectionStr & _
                            "Initial Catalog=" & msDATABASENAME & ";"

                        If mbTrustedConn = False Then
                            sConnectionStr = sConnectionStr & _
                                "uid=" & msSQLLoginId & ";"
                            sConnectionStr = sConnectionStr & _
                                "pwd=" & msSQLPassword & ";"
                            sConnectionStr = sConnectionStr & _
                                "Trusted_Connection=No;"
                        Else
                            sConnectionStr = sConnectionStr & _
                                "Trusted_Connection=Yes;"
                        End If

                    End If

                    moSQLConnection.ConnectionString = sConnectionStr
                ElseIf muDataSourceType = DataSourceType.Oracle Then

                    moOracleConnection = New OleDb.OleDbConnection

                    ' msProvider is MSDAORA here, set by ValidateReqProperties just before.
                    sConnectionStr = sConnectionStr & "PROVIDER=" & msProvider & ";"
                    sConnectionStr = sConnectionStr & "DATA SOURCE=" & msOracleDataSource & ";"
                    sConnectionStr = sConnectionStr & "USER ID=" & _
                    msOracleLoginId & ";"
                    sConnectionStr = sConnectionStr & "PASSWORD=" & _
                        msOraclePassword & ";"

                    moOracleConnection.ConnectionString = sConnectionStr
                End If

                ' True only means a connection string was assigned; nothing has been opened yet.
                PrepareConnection = True

            End If

        Catch ex As Exception
            PrepareConnection = False
            msErrorMsg = GetLangString(79)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & " " & _
                             GetLangString(2) & vbNewLine & _
                             gsLogFilePath
            End If

            moException.HandleException(ex)

        End Try

    End Function


    ''' <summary>
    '''  Opens a connection to the database
    ''' </summary>
    Public Function OpenConnection() As Boolean

        Try

            ' When a connection is already marked open, this returns True without checking its
            ' state or whether it belongs to the current DatabaseType.
            If mbConnectionOpen = False Then
                ' A False result leaves msErrorMsg as set by validation; no further message is
                ' added.
                If PrepareConnection() = True Then

                    If muDataSourceType = DataSourceType.Access Then
                        ' Open throws when the database cannot be reached or the login fails. The
                        ' Catch then returns False with message 79.
                        moAccessConn.Open()
                    ElseIf muDataSourceType = DataSourceType.SQLServer Then
                        moSQLConnection.Open()
                    ElseIf muDataSourceType = DataSourceType.Oracle Then
                        moOracleConnection.Open()
                    End If

                    OpenConnection = True
                    ' Set only after Open succeeded, so a failed open never marks the connection
                    ' as open.
                    mbConnectionOpen = True

                Else
                    mbConnectionOpen = False
                    OpenConnection = False
                End If
            Else
                OpenConnection = True
            End If

        Catch ex As Exception
            OpenConnection = False
            mbConnectionOpen = False
            msErrorMsg = GetLangString(79)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & " " & _
                             GetLangString(2) & vbNewLine & _
                             gsLogFilePath
            End If
            moException.HandleException(ex)

        End Try

    End Function


    ''' <summary>
    '''  Closes the connection
    ''' </summary>
    Public Sub CloseConnection()

        ' Closes only the connection of the current DatabaseType, and only if it is not already
        ' Closed. There is no Try here, so an exception from Close reaches the caller.
        If muDataSourceType = DataSourceType.Access Then
            If Not moAccessConn Is Nothing Then
                If moAccessConn.State <> ConnectionState.Closed Then
                    moAccessConn.Close()
                End If
            End If

        Else
            If muDataSourceType = DataSourceType.SQLServer Then
                If Not moSQLConnection Is Nothing Then
                    If moSQLConnection.State <> ConnectionState.Closed Then
                        moSQLConnection.Close()
                    End If
                End If

            Else

                If muDataSourceType = DataSourceType.Oracle Then
                    If Not moOracleConnection Is Nothing Then
                        If moOracleConnection.State <> ConnectionState.Closed Then
                            moOracleConnection.Close()
                        End If
                    End If
                End If

            End If
        End If

        ' Cleared so the next OpenConnection builds and opens a fresh connection.
        mbConnectionOpen = False
        ' Closing the connection ends any pending transaction, so it is no longer pending.
        mbBeginTrans = False

    End Sub


    ''' <summary>
    '''  Validates the required properties.
    ''' </summary>
    Private Function ValidateReqProperties() As Boolean


        Try

            ' Starts as True. Each failed check sets False and a message, and the ElseIf chains
            ' stop at the first failure, so only one message is reported.
            ValidateReqProperties = True
            msErrorMsg = ""

            'see if required data for each provider
            'is supplied
            Select Case muDataSourceType

                Case mCommonGlobals.DataSourceType.Access

                    'mdb path is required
                    If msMDBPath = "" Then
                        msErrorMsg = GetLangString(3)
                        ValidateReqProperties = False
                    ElseIf _
                       Dir(msMDBPath) = "" Then
                        msErrorMsg = GetLangString(4) & " '" & _
                            msMDBPath & "'"
                        ValidateReqProperties = False
                    ElseIf mbOpenDBToRead = False Then
                        'check to see if file is read only
                        If (System.IO.File.GetAttributes(MDBPath) And _
                           FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                            msErrorMsg = _
                                 GetLangString(21) & " '" & _
                                msMDBPath & "'"
                            ValidateReqProperties = False
                        End If
                    End If

                    If ValidateReqProperties = True Then
                        ' Jet 4.0 is used when no provider was supplied or when the provider left
                        ' over is the SQL Server or Oracle one, so any other ProviderString takes
                        ' precedence.
                        If msProvider = "" OrElse msProvider = "SQLOLEDB" OrElse _
                           msProvider = "MSDAORA" Then
                            msProvider = "Microsoft.Jet.OLEDB.4.0"
                        End If
                    End If


                Case mCommonGlobals.DataSourceType.SQLServer

                    ' The server is checked before the database name, and the login only after
                    ' both pass.
                    If msDatabaseServer = "" Then
                        msErrorMsg = GetLangString(5)
                        ValidateReqProperties = False
                    ElseIf msDATABASENAME = "" Then
                        msErrorMsg = GetLangString(6)
                        ValidateReqProperties = False
                    End If

                    If ValidateReqProperties = True Then
                        If mbTrustedConn = False Then
                            If msSQLLoginId = "" Then
                                msErrorMsg = GetLangString(7)
                                ValidateReqProperties = False
                            End If
                        End If
                    End If

                    If ValidateReqProperties = True Then
                        If msProvider = "" Then
                            ' Filled in only when empty; any other value is kept.
                            msProvider = "SQLOLEDB"
                        End If
                    End If

                Case mCommonGlobals.DataSourceType.Oracle

                    ' The Oracle checks reuse messages 5 and 7 from the SQL Server case.
                    If msOracleDataSource = "" Then
                        msErrorMsg = GetLangString(5)
                        ValidateReqProperties = False
                    ElseIf msOracleLoginId = "" Then
                        msErrorMsg = GetLangString(7)
                        ValidateReqProperties = False
                    End If

                    If ValidateReqProperties = True Then
                        ' Overwrites any ProviderString, so Oracle always opens through MSDAORA.
                        msProvider = "MSDAORA"
                    End If


                Case Else

                    ' NotSet or any other value ends here with message 8.
                    msErrorMsg = GetLangString(8)
                    ValidateReqProperties = False

            End Select

        Catch ex As Exception
            ValidateReqProperties = False
            msErrorMsg = GetLangString(80)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & " " & _
                             GetLangString(2) & vbNewLine & _
                             gsLogFilePath
            End If
            moException.HandleException(ex)

        End Try

    End Function


    ''' <summary>
    '''  Executes a query of the specified type.
    '''  Possible Types:
    '''   ExecuteReader
    '''   ExecuteScalar
    '''   ExecuteNonQuery
    ''' </summary>
    Public Function ExecuteQuery(ByVal Type As mCommonGlobals.CommandType, _
                                    ByVal sCommandText As String) As Object

        Dim moOleDbCommand As New OleDb.OleDbCommand


        Dim moSqlCommand As New SqlClient.SqlCommand
        Dim moOracleCommand As OleDb.OleDbCommand = New OleDb.OleDbCommand

        msErrorMsg = ""
        ' The result stays Nothing unless the data source and command type match and the call
        ' succeeds. The caller casts the Object to a reader, an Integer count or the scalar value,
        ' depending on the Type passed.
        ExecuteQuery = Nothing

        ' No check is made that the connection is open. A Nothing or closed connection makes the
        ' Execute call throw, and its Try turns that into a message and a Nothing result.
        If muDataSourceType = DataSourceType.Access Then

            If mbBeginTrans = True Then
                moOleDbCommand.Transaction = moAccessTransaction
            End If
            moOleDbCommand.Connection = moAccessConn
            moOleDbCommand.CommandText = sCommandText
            Select Case Type

                Case mCommonGlobals.CommandType.ExecuteReader

                    Try
                        ' The reader is returned open and still uses the connection, which may
                        ' refuse other commands until it is closed. GetDataTableUsingDataReader
                        ' closes it right after loading.
                        ExecuteQuery = moOleDbCommand.ExecuteReader
                    Catch ex As Exception
                        msErrorMsg = GetLangString(9)
                        If moException.WriteToLog = True Then
                            msErrorMsg = msErrorMsg & " " & _
                                         GetLangString(2) & vbNewLine & _
                                         gsLogFilePath
                        End If
                        moException.HandleException(ex)
                    End Try

                Case mCommonGlobals.CommandType.ExecuteNonQuery
                    Try
                        ' Returns the number of affected rows, boxed as an Integer.
                        ExecuteQuery = moOleDbCommand.ExecuteNonQuery
                    Catch ex As Exception
                        msErrorMsg = GetLangString(10)
                        If moException.WriteToLog = True Then
                            msErrorMsg = msErrorMsg & " " & _
                                         GetLangString(2) & vbNewLine & _
                                         gsLogFilePath
                        End If
                        moException.HandleException(ex)
                    End Try

                Case mCommonGlobals.CommandType.ExecuteScalar

                    Try
                        ' Returns the first column of the first row; Nothing when the query
                        ' returns no rows, and DBNull.Value when that column is null.
                        ExecuteQuery = moOleDbCommand.ExecuteScalar
                    Catch ex As Exception
                        msErrorMsg = GetLangString(16)
                        If moException.WriteToLog = True Then
                            msErrorMsg = msErrorMsg & " " & _
                                         GetLangString(2) & vbNewLine & _
                                         gsLogFilePath
                        End If
                        moException.HandleException(ex)
                    End Try

            End Select
        ElseIf muDataSourceType = DataSourceType.SQLServer Then

            moSqlCommand.Connection = moSQLConnection
            moSqlCommand.CommandText = sCommandText
            'transaction processing
            If mbBeginTrans = True Then
                moSqlCommand.Transaction = moSQLTransaction
            End If
            Select Case Type

                Case mCommonGlobals.CommandType.ExecuteReader

                    Try
                        ExecuteQuery = moSqlCommand.ExecuteReader
                    Catch ex As Exception
                        msErrorMsg = GetLangString(9)
                        If moException.WriteToLog = True Then
                            msErrorMsg = msErrorMsg & " " & _
                                         GetLangString(2) & vbNewLine & _
                                         gsLogFilePath
                        End If
                        moException.HandleException(ex)
                    End Try

                Case mCommonGlobals.CommandType.ExecuteNonQuery

                    Try
                        ExecuteQuery = moSqlCommand.ExecuteNonQuery
                    Catch ex As Exception
                        msErrorMsg = GetLangString(10)
                        If moException.WriteToLog = True Then
                            msErrorMsg = msErrorMsg & " " & _
                                         GetLangString(2) & vbNewLine & _
                                         gsLogFilePath
                        End If
                        moException.HandleException(ex)
                    End Try

                Case mCommonGlobals.CommandType.ExecuteScalar

                    Try
                        ExecuteQuery = moSqlCommand.ExecuteScalar
                    Catch ex As Exception
                        msErrorMsg = GetLangString(16)
                        If moException.WriteToLog = True Then
                            msErrorMsg = msErrorMsg & " " & _
                                         GetLangString(2) & vbNewLine & _
                                         gsLogFilePath
                        End If

                        moException.HandleException(ex)
                    End Try

            End Select
        ElseIf muDataSourceType = mCommonGlobals.DataSourceType.Oracle Then

            ' The Oracle branch matches the other two, using the Oracle connection and
            ' transaction.
            moOracleCommand.Connection = moOracleConnection
            moOracleCommand.CommandText = sCommandText
            'transaction processing
            If mbBeginTrans = True Then
                moOracleCommand.Transaction = moOracleTransaction
            End If

            Select Case Type

                Case mCommonGlobals.CommandType.ExecuteReader

                    Try
                        ExecuteQuery = moOracleCommand.ExecuteReader
                    Catch ex As Exception
                        msErrorMsg = GetLangString(9)
                        If moException.WriteToLog = True Then
                            msErrorMsg = msErrorMsg & " " & _
                                         GetLangString(2) & vbNewLine & _
                                         gsLogFilePath
                        End If
                        moException.HandleException(ex)
                    End Try

                Case mCommonGlobals.CommandType.ExecuteNonQuery

                    Try
                        ExecuteQuery = moOracleCommand.ExecuteNonQuery
                    Catch ex As Exception
                        msErrorMsg = GetLangString(10)
                        If moException.WriteToLog = True Then
                            msErrorMsg = msErrorMsg & " " & _
                                         GetLangString(2) & vbNewLine & _
                                         gsLogFilePath
                        End If
                        moException.HandleException(ex)
                    End Try

                Case mCommonGlobals.CommandType.ExecuteScalar

                    Try
                        ExecuteQuery = moOracleCommand.ExecuteScalar
                    Catch ex As Exception
                        msErrorMsg = GetLangString(16)
                        If moException.WriteToLog = True Then
                            msErrorMsg = msErrorMsg & " " & _
                                         GetLangString(2) & vbNewLine & _
                                         gsLogFilePath
                        End If

                        moException.HandleException(ex)
                    End Try

            End Select

        End If

    End Function


    ''' <summary>
    ''' Reads column iFieldNumber (zero-based) of the current row into lValue. Prefixing "" turns
    ''' the value into text, and VB concatenation turns DBNull into an empty string, so a NULL
    ''' column reaches CLng1 as "". If anything throws, lValue keeps its previous value and
    ''' msErrorMsg gets message 13.
    ''' </summary>
    Public Sub Reader_GetFieldValue(ByVal oDataReader As IDataReader, _
                                    ByRef lValue As Long, _
                                    ByVal iFieldNumber As Integer)

        Try
            lValue = moGlobalGen.CLng1("" & oDataReader.GetValue(iFieldNumber))

        Catch ex As Exception
            msErrorMsg = GetLangString(13)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & " " & _
                             GetLangString(2) & vbNewLine & _
                             gsLogFilePath
            End If
            moException.HandleException(ex)

        End Try

    End Sub


    ''' <summary>
    ''' Same conversion by column name. An unknown name makes the reader throw, which leaves lValue
    ''' unchanged.
    ''' </summary>
    Public Sub Reader_GetFieldValue(ByVal oDataReader As IDataReader, _
                                    ByRef lValue As Long, _
                                    ByVal sFieldName As String)

        Try
            lValue = moGlobalGen.CLng1("" & oDataReader(sFieldName))

        Catch ex As Exception
            msErrorMsg = GetLangString(13)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & " " & _
                             GetLangString(2) & vbNewLine & _
                             gsLogFilePath
            End If
            moException.HandleException(ex)

        End Try

    End Sub


    ''' <summary>
    ''' Single version using CSng1, with message 14 on failure.
    ''' </summary>
    Public Sub Reader_GetFieldValue(ByVal oDataReader As IDataReader, _
                                    ByRef nValue As Single, _
                                    ByVal iFieldNumber As Integer)

        Try
            nValue = moGlobalGen.CSng1("" & oDataReader.GetValue(iFieldNumber))

        Catch ex As Exception
            msErrorMsg = GetLangString(14)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & " " & _
                             GetLangString(2) & vbNewLine & _
                             gsLogFilePath
            End If
            moException.HandleException(ex)

        End Try

    End Sub


    ''' <summary>
    ''' ToString on DBNull also yields "", so a NULL column still reaches CSng1 as an empty string.
    ''' </summary>
    Public Sub Reader_GetFieldValue(ByVal oDataReader As IDataReader, _
                                    ByRef nValue As Single, _
                                    ByVal sFieldName As String)

        Try
            nValue = moGlobalGen.CSng1("" & oDataReader(sFieldName).ToString)

        Catch ex As Exception
            msErrorMsg = GetLangString(14)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & " " & _
                             GetLangString(2) & vbNewLine & _
                             gsLogFilePath
            End If
            moException.HandleException(ex)
        End Try

    End Sub


    ''' <summary>
    ''' The String version uses no helper: a NULL column gives "", and any other value gives its
    ''' string form.
    ''' </summary>
    Public Sub Reader_GetFieldValue(ByVal oDataReader As IDataReader, _
                                    ByRef sValue As String, _
                                    ByVal iFieldNumber As Integer)

        Try

            sValue = CStr("" & oDataReader.GetValue(iFieldNumber))

        Catch ex As Exception
            msErrorMsg = GetLangString(11)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & " " & _
                             GetLangString(2) & vbNewLine & _
                             gsLogFilePath
            End If
            moException.HandleException(ex)

        End Try

    End Sub


    ''' <summary>
    ''' By-name String version, with message 11 on failure and sValue untouched.
    ''' </summary>
    Public Sub Reader_GetFieldValue(ByVal oDataReader As IDataReader, _
                                    ByRef sValue As String, _
                                    ByVal sFieldName As String)

        Try
            sValue = "" & oDataReader(sFieldName).ToString
        Catch ex As Exception
            msErrorMsg = GetLangString(11)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & " " & _
                             GetLangString(2) & vbNewLine & _
                             gsLogFilePath
            End If
            moException.HandleException(ex)

        End Try

    End Sub


    ''' <summary>
    ''' Date version using cDate1, with message 15 on failure.
    ''' </summary>
    Public Sub Reader_GetFieldValue(ByVal oDataReader As IDataReader, _
                                    ByRef dtValue As Date, _
                                    ByVal iFieldNumber As Integer)

        Try
            dtValue = moGlobalGen.cDate1("" & oDataReader.GetValue(iFieldNumber))

        Catch ex As Exception
            msErrorMsg = GetLangString(15)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & " " & _
                              GetLangString(2) & vbNewLine & _
                              gsLogFilePath
            End If
            moException.HandleException(ex)

        End Try

    End Sub


    Public Sub Reader_GetFieldValue(ByVal oDataReader As IDataReader, _
                                    ByRef dtValue As Date, _
                                    ByVal sFieldName As String)

        Try
            dtValue = moGlobalGen.cDate1("" & oDataReader(sFieldName))

        Catch ex As Exception
            msErrorMsg = GetLangString(15)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & " " & _
                             GetLangString(2) & vbNewLine & _
                             gsLogFilePath
            End If

            moException.HandleException(ex)

        End Try

    End Sub


    ''' <summary>
    ''' Integer version using CInt1, with message 12 on failure.
    ''' </summary>
    Public Sub Reader_GetFieldValue(ByVal oDataReader As IDataReader, _
                                    ByRef iValue As Integer, _
                                    ByVal iFieldNumber As Integer)

        Try
            iValue = moGlobalGen.CInt1("" & oDataReader.GetValue(iFieldNumber))

        Catch ex As Exception
            msErrorMsg = GetLangString(12)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & " " & _
                             GetLangString(2) & vbNewLine & _
                             gsLogFilePath
            End If

            moException.HandleException(ex)

        End Try

    End Sub


    Public Sub Reader_GetFieldValue(ByVal oDataReader As IDataReader, _
                                    ByRef iValue As Integer, _
                                    ByVal sFieldName As String)

        Try
            iValue = moGlobalGen.CInt1("" & oDataReader(sFieldName))

        Catch ex As Exception
            msErrorMsg = GetLangString(12)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & " " & _
                             GetLangString(2) & vbNewLine & _
                             gsLogFilePath
            End If

            moException.HandleException(ex)

        End Try

    End Sub


    ''' <summary>
    ''' Boolean version using cBool1, with message 20 on failure.
    ''' </summary>
    Public Sub Reader_GetFieldValue(ByVal oDataReader As IDataReader, _
                                    ByRef bValue As Boolean, _
                                    ByVal sFieldName As String)

        Try
            bValue = moGlobalGen.cBool1("" & oDataReader(sFieldName))

        Catch ex As Exception
            msErrorMsg = GetLangString(20)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & " " & _
                             GetLangString(2) & vbNewLine & _
                             gsLogFilePath
            End If
            moException.HandleException(ex)

        End Try

    End Sub


    Public Sub Reader_GetFieldValue(ByVal oDataReader As IDataReader, _
                                    ByRef bValue As Boolean, _
                                    ByVal iFieldNumber As Integer)

        Try
            bValue = moGlobalGen.cBool1("" & oDataReader.GetValue(iFieldNumber))

        Catch ex As Exception
            msErrorMsg = GetLangString(20)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & " " & _
                             GetLangString(2) & vbNewLine & _
                             gsLogFilePath
            End If

            moException.HandleException(ex)

        End Try

    End Sub


    Public Function BeginTrans() As Boolean

        Try

            BeginTrans = False

            ' Only one transaction can be pending. A second call while one is open returns False
            ' with message 17 and leaves the pending transaction as it is.
            If mbBeginTrans = False Then

                If muDataSourceType = DataSourceType.Access Then

                    ' Only checks that the connection object exists. BeginTransaction on a
                    ' connection that is not open throws, and the Catch reports it with message
                    ' 81.
                    If Not moAccessConn Is Nothing Then
                        moAccessTransaction = moAccessConn.BeginTransaction
                        ' Set only after BeginTransaction returned, so the query and save methods
                        ' enlist their commands from the next call on.
                        mbBeginTrans = True
                        BeginTrans = True
                    Else
                        msErrorMsg = GetLangString(75)
                    End If
                End If

                If muDataSourceType = DataSourceType.SQLServer Then
                    If Not moSQLConnection Is Nothing Then
                        moSQLTransaction = moSQLConnection.BeginTransaction
                        mbBeginTrans = True
                        BeginTrans = True
                    Else
                        msErrorMsg = GetLangString(75)
                    End If
                End If

                ' A NotSet type matches no branch and returns False with msErrorMsg unchanged.
                If muDataSourceType = DataSourceType.Oracle Then

                    If Not moOracleConnection Is Nothing Then
                        moOracleTransaction = moOracleConnection.BeginTransaction
                        mbBeginTrans = True
                        BeginTrans = True
                    Else
                        msErrorMsg = GetLangString(75)
                    End If
                End If

            Else
                msErrorMsg = GetLangString(17)
            End If

        Catch ex As Exception
            BeginTrans = False
            msErrorMsg = GetLangString(81)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & " " & _
                             GetLangString(2) & vbNewLine & _
                             gsLogFilePath
            End If
            moException.HandleException(ex)
        End Try

    End Function


    Public Function CommitTrans() As Boolean

        Try

            CommitTrans = False

            ' With no pending transaction, this returns False with message 18.
            If mbBeginTrans = True Then

                If muDataSourceType = DataSourceType.Access Then
                    If Not moAccessConn Is Nothing Then
                        ' If Commit throws, mbBeginTrans stays True, so RollbackTrans can still be
                        ' tried; the Catch reports message 76.
                        moAccessTransaction.Commit()
                        ' Cleared only after a successful commit; later commands then run outside
                        ' any transaction.
                        mbBeginTrans = False
                        CommitTrans = True
                    Else
                        msErrorMsg = GetLangString(75)
                    End If
                End If

                If muDataSourceType = DataSourceType.SQLServer Then
                    If Not moSQLConnection Is Nothing Then
                        moSQLTransaction.Commit()
                        mbBeginTrans = False
                        CommitTrans = True
                    Else
                        msErrorMsg = GetLangString(75)
                    End If
                End If


                If muDataSourceType = DataSourceType.Oracle Then
                    If Not moOracleConnection Is Nothing Then
                        moOracleTransaction.Commit()
                        mbBeginTrans = False
                        CommitTrans = True
                    Else
                        msErrorMsg = GetLangString(75)
                    End If
                End If

            Else
                msErrorMsg = GetLangString(18)
            End If

        Catch ex As Exception
            CommitTrans = False
            msErrorMsg = GetLangString(76)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & " " & _
                              GetLangString(2) & vbNewLine & _
                              gsLogFilePath
            End If

            moException.HandleException(ex)

        End Try

    End Function


    Public Function RollbackTrans() As Boolean

        Try

            RollbackTrans = False

            ' With no pending transaction, this returns False with message 19.
            If mbBeginTrans = True Then

                If muDataSourceType = DataSourceType.Access Then
                    If Not moAccessConn Is Nothing Then
                        ' Undoes the changes made through enlisted commands since BeginTrans,
                        ' including rows written by Save_To_Database. If Rollback throws, the flag
                        ' stays True and message 77 is set.
                        moAccessTransaction.Rollback()
                        mbBeginTrans = False
                        RollbackTrans = True
                    Else
                        msErrorMsg = GetLangString(75)
                    End If

                End If

                If muDataSourceType = DataSourceType.SQLServer Then

                    If Not moSQLConnection Is Nothing Then
                        moSQLTransaction.Rollback()
                        mbBeginTrans = False
                        RollbackTrans = True
                    Else
                        msErrorMsg = GetLangString(75)
                    End If

                End If

                If muDataSourceType = DataSourceType.Oracle Then

                    If Not moOracleConnection Is Nothing Then
                        moOracleTransaction.Rollback()
                        mbBeginTrans = False
                        RollbackTrans = True
                    Else
                        msErrorMsg = GetLangString(75)
                    End If

                End If

            Else
                msErrorMsg = GetLangString(19)
            End If

        Catch ex As Exception
            RollbackTrans = False
            msErrorMsg = GetLangString(77)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & " " & _
                             GetLangString(2) & vbNewLine & _
                             gsLogFilePath
            End If
            moException.HandleException(ex)
        End Try

    End Function


    Private Sub OnRowUpdated(ByVal sender As Object, _
            ByVal args As OleDbRowUpdatedEventArgs)

        Dim iIdentityValue As Integer = 0
        Dim mComm As New OleDbCommand("SELECT @@IDENTITY", _
                                         moAccessConn)
        ' The query is given the same transaction because the provider will not run a command
        ' outside the pending transaction on this connection.
        mComm.Transaction = moAccessTransaction

        Dim oDataRow As DataRow = args.Row
        If args.StatementType = StatementType.Insert Then
            ' CInt converts the returned value. An exception here propagates out of Update into
            ' the Catch of Save_To_Database, which returns False.
            iIdentityValue = CInt(mComm.ExecuteScalar())
            RaiseEvent IdentityGenerated(oDataRow, iIdentityValue)
        End If

    End Sub


    ''' <summary>
    ''' Loads a query result into a standalone DataTable named sTableName by reading ExecuteQuery's
    ''' data reader. Unlike GetDataSet, it uses no adapter or FillSchema and returns a DataTable
    ''' rather than a DataSet.
    ''' </summary>
    Public Function GetDataTableUsingDataReader(ByVal sSql As String, _
                                                ByVal sTableName As String) As DataTable

        Dim moSqlDataReader As SqlDataReader = Nothing
        Dim moDataReader As OleDbDataReader

        Dim moDataTable As DataTable = Nothing

        Dim moOracleDataReader As OleDbDataReader = Nothing
        Dim moAccessDataReader As OleDbDataReader = Nothing

        Try

            msErrorMsg = ""
            If muDataSourceType = DataSourceType.Access Then
                If Not moAccessConn Is Nothing Then
                    If moAccessConn.State = ConnectionState.Open Then

                        ' ExecuteQuery's Object result is converted implicitly to the reader type.
                        ' ExecuteQuery also attaches any pending transaction, and on failure
                        ' returns Nothing with its own message in msErrorMsg.
                        moAccessDataReader = ExecuteQuery(mCommonGlobals.CommandType.ExecuteReader, sSql)

                        ' A Nothing reader skips the load, so the method returns Nothing with
                        ' ExecuteQuery's error message.
                        If Not moAccessDataReader Is Nothing Then

                            moDataTable = New DataTable
                            moDataTable.TableName = sTableName
                            ' Load reads every remaining row and column from the reader into the
                            ' table.
                            moDataTable.Load(moAccessDataReader)

                            ' Closing the reader at once frees the connection for the next
                            ' command.
                            moAccessDataReader.Close()
                            moAccessDataReader = Nothing

                        End If

                        Return moDataTable

                    End If

                    ' Reached only when the Access connection exists but is not Open. A Closed
                    ' state gets a message; other states return Nothing without one.
                    If moAccessConn.State = _
                        ConnectionState.Closed Then
                        msErrorMsg = GetLangString("connection closed.")
                    End If

                End If
            End If

            ' The SQL Server and Oracle branches repeat the Access steps but set no message when
            ' the connection is missing or not open.
            If muDataSourceType = DataSourceType.SQLServer Then
                If Not moSQLConnection Is Nothing Then
                    If moSQLConnection.State = ConnectionState.Open Then
                        moSqlDataReader = ExecuteQuery(mCommonGlobals.CommandType.ExecuteReader, sSql)

                        If Not moSqlDataReader Is Nothing Then

                            moDataTable = New DataTable
                            moDataTable.TableName = sTableName
                            moDataTable.Load(moSqlDataReader)

                            moSqlDataReader.Close()
                            moSqlDataReader = Nothing

                        End If

                        Return moDataTable

                    End If
                End If
            End If

            If muDataSourceType = DataSourceType.Oracle Then
                If Not moOracleConnection Is Nothing Then
                    If moOracleConnection.State = ConnectionState.Open Then

                        moOracleDataReader = ExecuteQuery(mCommonGlobals.CommandType.ExecuteReader, sSql)

                        If Not moOracleDataReader Is Nothing Then

                            moDataTable = New DataTable
                            moDataTable.TableName = sTableName
                            moDataTable.Load(moOracleDataReader)

                            moOracleDataReader.Close()
                            moOracleDataReader = Nothing

                        End If

                        Return moDataTable

                    End If
                End If
            End If

        Catch ex As Exception
            ' Exceptions from Load or Close land here. The function then ends without a Return and
            ' yields Nothing.
            msErrorMsg = GetLangString(78)
            If moException.WriteToLog = True Then
                msErrorMsg = msErrorMsg & " " & _
                             GetLangString(2) & vbNewLine & _
                             gsLogFilePath
            End If
            moException.HandleException(ex)

        End Try

    End Function

#End Region

End Class
