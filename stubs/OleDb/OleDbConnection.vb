' Stands in for System.Data.OleDb's OleDbConnection and OleDbTransaction with the Jet provider
' (Microsoft.Jet.OLEDB.4.0), which Mono does not implement. An Access file of the program is a
' SQLite file under the same name and path, opened through Mono.Data.Sqlite. Written from
' PriroZo.cDatabase and the parts that use its AccessConnection, with only the members they use.
' Their bases, SqliteBackedConnection and SqliteBackedTransaction, are shared with the SqlClient
' stand-in (stubs/SqlClient).
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    ' A connection to one SQLite file, which the provider's keys name (FileName). mbTSql tells the
    ' commands which SQL the program writes to it: Jet's or SQL Server's.
    Public MustInherit Class SqliteBackedConnection
        Inherits DbConnection

        Private msConnectionString As String = ""
        Private msDataSource As String = ""
        Protected msFile As String = ""
        Friend moConnection As New SqliteConnection
        Friend ReadOnly mbTSql As Boolean

        Protected Sub New(ByVal bTSql As Boolean)
            mbTSql = bTSql
        End Sub

        Protected MustOverride Function FileName(ByVal oKeys As DbConnectionStringBuilder) As String

        ' Keeps the provider's string as given (callers hand it on to ADODB).
        Public Overrides Property ConnectionString As String
            Get
                Return msConnectionString
            End Get
            Set(ByVal Value As String)
                Dim oKeys As New DbConnectionStringBuilder With {.ConnectionString = Value}
                Dim oSqliteKeys As New SqliteConnectionStringBuilder
                msConnectionString = Value
                msDataSource = CStr(oKeys("Data Source"))
                msFile = FileName(oKeys)
                ' The native library sees no MONO_IOMAP, so Windows separators are turned here.
                oSqliteKeys.DataSource = msFile.Replace("\", "/")
                oSqliteKeys.FailIfMissing = True
                ' Jet lets one connection hold a transaction open while others write: in SQLite that
                ' takes WAL, where readers do not block writers, and a BEGIN that locks nothing
                ' until used (ReadCommitted gives a deferred BEGIN). The builder knows no WAL value.
                oSqliteKeys.DefaultIsolationLevel = IsolationLevel.ReadCommitted
                moConnection.ConnectionString = oSqliteKeys.ConnectionString & ";Journal Mode=WAL"
            End Set
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return msDataSource
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return moConnection.ServerVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return moConnection.State
            End Get
        End Property

        Public Overrides Sub Open()
            moConnection.Open()
        End Sub

        ' The writes are put in the file itself, not left in its WAL, so that a copy of the file is
        ' whole, as with Jet, while other connections keep it open (SQLite does this itself on the
        ' last close, and then removes the WAL). A connection of its own does it: this one may still
        ' have a reader open, which would stop it.
        Public Overrides Sub Close()
            Dim bOpen As Boolean = moConnection.State = ConnectionState.Open
            moConnection.Close()
            If bOpen AndAlso IO.File.Exists(msFile & "-wal") Then
                Using oConnection As New SqliteConnection(moConnection.ConnectionString)
                    oConnection.Open()
                    Using oCommand As New SqliteCommand("PRAGMA wal_checkpoint", oConnection)
                        oCommand.ExecuteNonQuery()
                    End Using
                End Using
            End If
        End Sub

        Public Overrides Sub ChangeDatabase(ByVal sDatabaseName As String)
            moConnection.ChangeDatabase(sDatabaseName)
        End Sub

        ' "Indexes" (Jet) and "IndexColumns" (SQL Server) give one row per index column, with
        ' TABLE_NAME, INDEX_NAME, CONSTRAINT_NAME and COLUMN_NAME. A primary key keeps the name its
        ' CONSTRAINT gave it (Jet's own name for an unnamed one is PrimaryKey). SQL Server's
        ' restrictions (catalog, schema, table) are in SQLite's order, Jet's are not. Other
        ' collections come from SQLite as they are.
        Public Overrides Function GetSchema(ByVal sCollectionName As String, ByVal sRestrictions() As String) As DataTable
            If String.Compare(sCollectionName, "Indexes", True) <> 0 AndAlso String.Compare(sCollectionName, "IndexColumns", True) <> 0 Then
                Return moConnection.GetSchema(sCollectionName, sRestrictions)
            End If
            Dim oIndexes As DataTable = moConnection.GetSchema("IndexColumns", If(mbTSql, sRestrictions, Nothing))
            For Each oRow As DataRow In oIndexes.Rows
                If CStr(oRow("INDEX_NAME")).StartsWith("sqlite_") Then
                    oRow("INDEX_NAME") = JetSql.PrimaryKeyName(moConnection, CStr(oRow("TABLE_NAME")))
                    oRow("CONSTRAINT_NAME") = oRow("INDEX_NAME")
                End If
            Next
            Return oIndexes
        End Function

        Public Overrides Function GetSchema(ByVal sCollectionName As String) As DataTable
            Return GetSchema(sCollectionName, Nothing)
        End Function

        Public Overrides Function GetSchema() As DataTable
            Return moConnection.GetSchema()
        End Function

    End Class


    Public NotInheritable Class OleDbConnection
        Inherits SqliteBackedConnection

        Public Sub New()
            MyBase.New(False)
        End Sub

        ' Of the Jet keys only Data Source is used: a SQLite file carries no database password, so
        ' Jet OLEDB:Database Password is not checked.
        Protected Overrides Function FileName(ByVal oKeys As DbConnectionStringBuilder) As String
            Return CStr(oKeys("Data Source"))
        End Function

        Public Shadows Function BeginTransaction() As OleDbTransaction
            Return New OleDbTransaction(Me, moConnection.BeginTransaction())
        End Function

        Protected Overrides Function BeginDbTransaction(ByVal uIsolationLevel As IsolationLevel) As DbTransaction
            Return New OleDbTransaction(Me, moConnection.BeginTransaction(uIsolationLevel))
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New OleDbCommand("", Me)
        End Function

    End Class


    Public MustInherit Class SqliteBackedTransaction
        Inherits DbTransaction

        Private moConnection As SqliteBackedConnection
        Friend moTransaction As SqliteTransaction

        Protected Sub New(ByVal oConnection As SqliteBackedConnection, ByVal oTransaction As SqliteTransaction)
            moConnection = oConnection
            moTransaction = oTransaction
        End Sub

        Protected Overrides ReadOnly Property DbConnection As DbConnection
            Get
                Return moConnection
            End Get
        End Property

        Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
            Get
                Return moTransaction.IsolationLevel
            End Get
        End Property

        Public Overrides Sub Commit()
            moTransaction.Commit()
        End Sub

        Public Overrides Sub Rollback()
            moTransaction.Rollback()
        End Sub

    End Class


    Public NotInheritable Class OleDbTransaction
        Inherits SqliteBackedTransaction

        Friend Sub New(ByVal oConnection As OleDbConnection, ByVal oTransaction As SqliteTransaction)
            MyBase.New(oConnection, oTransaction)
        End Sub

    End Class

End Namespace
