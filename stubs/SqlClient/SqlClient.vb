' Stands in for System.Data.SqlClient with a SQL Server, which cannot be had here: the server is
' this machine. Whatever server is named, its databases are SQLite files in one folder, SqlServer
' under the user's local application data (~/.local/share/SqlServer under Mono), one file
' <database name>.sqlite each, made empty when first opened, as a new SQL Server database starts
' empty. The login is a plain stand-in: user, password and trusted connection are not checked.
' Built on the Jet stand-in's classes (stubs/OleDb): the SQL Server SQL the program writes is
' turned into SQLite's by its JetSql (bTSql), and a bit is stored as 1. Written from
' PriroZo.cDatabase and the parts that use its SqlConnection (cInit, DBModifyNet's cDBCommands),
' and from ADODB's stand-in for a SQLOLEDB string, with only the members they use.
Imports System.Data.Common
Imports System.Data.OleDb
Imports Mono.Data.Sqlite

Namespace Global.System.Data.SqlClient

    Public NotInheritable Class SqlConnection
        Inherits SqliteBackedConnection

        Friend Shared ReadOnly msServerFolder As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "SqlServer")

        Public Sub New()
            MyBase.New(True)
        End Sub

        Protected Overrides Function FileName(ByVal oKeys As DbConnectionStringBuilder) As String
            Return IO.Path.Combine(msServerFolder, CStr(oKeys("Initial Catalog")) & ".sqlite")
        End Function

        Public Overrides Sub Open()
            IO.Directory.CreateDirectory(msServerFolder)
            If Not IO.File.Exists(msFile) Then SqliteConnection.CreateFile(msFile)
            MyBase.Open()
        End Sub

        Public Shadows Function BeginTransaction() As SqlTransaction
            Return New SqlTransaction(Me, moConnection.BeginTransaction())
        End Function

        Protected Overrides Function BeginDbTransaction(ByVal uIsolationLevel As IsolationLevel) As DbTransaction
            Return New SqlTransaction(Me, moConnection.BeginTransaction(uIsolationLevel))
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New SqlCommand("", Me)
        End Function

    End Class


    Public NotInheritable Class SqlTransaction
        Inherits SqliteBackedTransaction

        Friend Sub New(ByVal oConnection As SqlConnection, ByVal oTransaction As SqliteTransaction)
            MyBase.New(oConnection, oTransaction)
        End Sub

    End Class


    Public NotInheritable Class SqlCommand
        Inherits SqliteBackedCommand

        Public Sub New()
            MyBase.New("", Nothing)
        End Sub

        Public Sub New(ByVal sCommandText As String, ByVal oConnection As SqlConnection)
            MyBase.New(sCommandText, oConnection)
        End Sub

        Friend Overrides Function NewReader(ByVal oReader As SqliteDataReader, ByVal oCommand As SqliteCommand, ByVal uBehavior As CommandBehavior) As DbDataReader
            Return New SqlDataReader(oReader, oCommand, uBehavior)
        End Function

    End Class


    Public NotInheritable Class SqlDataReader
        Inherits SqliteBackedDataReader

        Friend Sub New(ByVal oReader As SqliteDataReader, ByVal oCommand As SqliteCommand, ByVal uBehavior As CommandBehavior)
            MyBase.New(oReader, oCommand, uBehavior, True)
        End Sub

    End Class


    Public NotInheritable Class SqlDataAdapter
        Inherits SqliteBackedDataAdapter

        Public Sub New()
        End Sub

        Public Sub New(ByVal sSelectCommandText As String, ByVal oConnection As SqlConnection)
            SelectCommand = New SqlCommand(sSelectCommandText, oConnection)
        End Sub

    End Class


    Public NotInheritable Class SqlCommandBuilder
        Inherits SqliteBackedCommandBuilder

        Public Sub New(ByVal oAdapter As SqlDataAdapter)
            MyBase.New(oAdapter)
        End Sub

    End Class

End Namespace
