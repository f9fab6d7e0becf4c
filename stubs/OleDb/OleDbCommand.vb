' Stands in for System.Data.OleDb's OleDbCommand and OleDbDataReader with the Jet provider, which
' Mono does not implement. The Jet SQL is turned into SQLite SQL (JetSql) and run through
' Mono.Data.Sqlite; values come back with Jet's types (Yes/No as Boolean, Long as Integer, dates
' as Date). Written from PriroZo.cDatabase and its callers, with only the members they use.
' Their bases, SqliteBackedCommand and SqliteBackedDataReader, are shared with the SqlClient
' stand-in (stubs/SqlClient), which turns SQL Server's SQL into SQLite's the same way.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public MustInherit Class SqliteBackedCommand
        Inherits DbCommand

        Private msCommandText As String = ""
        Private moConnection As SqliteBackedConnection
        Private moTransaction As SqliteBackedTransaction
        Private moCommand As New SqliteCommand
        Private muUpdatedRowSource As UpdateRowSource = UpdateRowSource.Both

        Protected Sub New(ByVal sCommandText As String, ByVal oConnection As SqliteBackedConnection)
            msCommandText = sCommandText
            moConnection = oConnection
        End Sub

        Friend MustOverride Function NewReader(ByVal oReader As SqliteDataReader, ByVal oCommand As SqliteCommand, ByVal uBehavior As CommandBehavior) As DbDataReader

        Public Overrides Property CommandText As String
            Get
                Return msCommandText
            End Get
            Set(ByVal Value As String)
                msCommandText = Value
            End Set
        End Property

        Public Overrides Property CommandTimeout As Integer
            Get
                Return moCommand.CommandTimeout
            End Get
            Set(ByVal Value As Integer)
                moCommand.CommandTimeout = Value
            End Set
        End Property

        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean

        Public Overrides Property UpdatedRowSource As UpdateRowSource
            Get
                Return muUpdatedRowSource
            End Get
            Set(ByVal Value As UpdateRowSource)
                muUpdatedRowSource = Value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return moConnection
            End Get
            Set(ByVal Value As DbConnection)
                moConnection = CType(Value, SqliteBackedConnection)
            End Set
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return moTransaction
            End Get
            Set(ByVal Value As DbTransaction)
                moTransaction = CType(Value, SqliteBackedTransaction)
            End Set
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return moCommand.Parameters
            End Get
        End Property

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return moCommand.CreateParameter()
        End Function

        Public Overrides Sub Cancel()
            moCommand.Cancel()
        End Sub

        Public Overrides Sub Prepare()
        End Sub

        ' Readies the SQLite command: Jet or SQL Server SQL turned into SQLite SQL, and parameter
        ' values stored as that SQL writes them (True as -1 in Jet, 1 in SQL Server; dates as text
        ' that sorts and compares in order).
        Private Function SqliteCommand() As SqliteCommand
            moCommand.Connection = moConnection.moConnection
            ' As the provider does, a transaction already committed or rolled back, or whose connection was closed, is let go.
            moCommand.Transaction = If(moTransaction Is Nothing OrElse moTransaction.moTransaction.Connection Is Nothing OrElse moTransaction.moTransaction.Connection.State <> ConnectionState.Open, Nothing, moTransaction.moTransaction)
            moCommand.CommandText = JetSql.ToSqlite(msCommandText, moConnection.moConnection, moConnection.mbTSql)
            For Each oParameter As SqliteParameter In moCommand.Parameters
                oParameter.ResetDbType() ' an adapter's command builder reuses a parameter for another column
                If TypeOf oParameter.Value Is Boolean Then
                    oParameter.DbType = DbType.Int32
                    oParameter.Value = If(CBool(oParameter.Value), If(moConnection.mbTSql, 1, -1), 0)
                ElseIf TypeOf oParameter.Value Is Date Then
                    oParameter.DbType = DbType.String
                    oParameter.Value = JetSql.DateText(CDate(oParameter.Value))
                End If
            Next
            Return moCommand
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal uBehavior As CommandBehavior) As DbDataReader
            Return NewReader(SqliteCommand().ExecuteReader(uBehavior), moCommand, uBehavior)
        End Function

        ' The statements are let go after each run (here, or when the reader closes): SQLite keeps a
        ' closed connection's file, and its WAL with the last writes, open while any are left.
        Public Overrides Function ExecuteNonQuery() As Integer
            Try
                Return SqliteCommand().ExecuteNonQuery()
            Finally
                moCommand.Connection = Nothing
            End Try
        End Function

        ' Read through the stand-in's reader so the value has the column's type.
        Public Overrides Function ExecuteScalar() As Object
            Using oReader As DbDataReader = ExecuteDbDataReader(CommandBehavior.Default)
                If oReader.Read() AndAlso oReader.FieldCount > 0 Then Return oReader.GetValue(0)
            End Using
            Return Nothing
        End Function

    End Class


    Public NotInheritable Class OleDbCommand
        Inherits SqliteBackedCommand

        Public Sub New()
            MyBase.New("", Nothing)
        End Sub

        Public Sub New(ByVal sCommandText As String, ByVal oConnection As OleDbConnection)
            MyBase.New(sCommandText, oConnection)
        End Sub

        Friend Overrides Function NewReader(ByVal oReader As SqliteDataReader, ByVal oCommand As SqliteCommand, ByVal uBehavior As CommandBehavior) As DbDataReader
            Return New OleDbDataReader(oReader, oCommand, uBehavior)
        End Function

    End Class


    ' Reads a column back with the type it was declared with; as Jet names them (Names), unless
    ' the reader is SQL Server's (mbTSql).
    Public MustInherit Class SqliteBackedDataReader
        Inherits DbDataReader

        Private moReader As SqliteDataReader
        Private moCommand As SqliteCommand
        Private muBehavior As CommandBehavior
        Private masNames() As String
        Private mbTSql As Boolean

        Protected Sub New(ByVal oReader As SqliteDataReader, ByVal oCommand As SqliteCommand, ByVal uBehavior As CommandBehavior, ByVal bTSql As Boolean)
            moReader = oReader
            moCommand = oCommand
            muBehavior = uBehavior
            mbTSql = bTSql
        End Sub

        ' The Jet or SQL Server type of a column, from the type name it was declared with; a
        ' computed column keeps the type SQLite gives it.
        Public Overrides Function GetFieldType(ByVal i As Integer) As Type
            Dim sType As String = moReader.GetDataTypeName(i).ToUpperInvariant()
            If sType.Contains("(") Then sType = sType.Substring(0, sType.IndexOf("("))
            Select Case sType.Trim()
                Case "BIT", "YESNO", "LOGICAL", "LOGICAL1", "BOOLEAN" : Return GetType(Boolean)
                Case "BYTE", "INTEGER1", "TINYINT" : Return GetType(Byte)
                Case "SHORT", "SMALLINT", "INTEGER2" : Return GetType(Short)
                Case "LONG", "INT", "INTEGER", "INTEGER4", "COUNTER", "AUTOINCREMENT" : Return GetType(Integer)
                Case "SINGLE", "REAL", "FLOAT4", "IEEESINGLE" : Return GetType(Single)
                Case "DOUBLE", "FLOAT", "FLOAT8", "NUMBER", "IEEEDOUBLE" : Return GetType(Double)
                Case "CURRENCY", "MONEY", "DECIMAL", "NUMERIC" : Return GetType(Decimal)
                Case "DATE", "DATETIME", "TIME", "TIMESTAMP" : Return GetType(Date)
                Case "TEXT", "MEMO", "CHAR", "VARCHAR", "NVARCHAR", "NCHAR", "LONGTEXT", "STRING", "NTEXT" : Return GetType(String)
                Case "OLEOBJECT", "LONGBINARY", "BINARY", "VARBINARY", "IMAGE" : Return GetType(Byte())
            End Select
            Return moReader.GetFieldType(i)
        End Function

        ' Dates are parsed from their text, so a date the SQL wrote as a string still reads back.
        Public Overrides Function GetValue(ByVal i As Integer) As Object
            If moReader.IsDBNull(i) Then Return DBNull.Value
            Dim oType As Type = GetFieldType(i)
            If oType Is GetType(Date) Then Return CDate(moReader.GetString(i))
            Dim oValue As Object = moReader.GetValue(i)
            If oType Is GetType(Object) OrElse oType Is GetType(Byte()) Then Return oValue
            Return Convert.ChangeType(oValue, oType)
        End Function

        ' SQLite's schema with the declared types put in, for DataAdapter.Fill and the command builder.
        ' As Jet and SQL Server, it marks key and unique columns only when asked for key info (so DataTable.Load sets no key).
        Public Overrides Function GetSchemaTable() As DataTable
            Dim oSchema As DataTable = moReader.GetSchemaTable()
            oSchema.Columns("DataType").ReadOnly = False
            oSchema.Columns("IsKey").ReadOnly = False
            oSchema.Columns("IsUnique").ReadOnly = False
            oSchema.Columns("ColumnName").ReadOnly = False
            oSchema.Columns("AllowDBNull").ReadOnly = False
            For Each oRow As DataRow In oSchema.Rows
                oRow("ColumnName") = GetName(CInt(oRow("ColumnOrdinal")))
                ' As Jet, only a column declared NOT NULL refuses nulls (SQLite says so of key columns too).
                If (muBehavior And CommandBehavior.KeyInfo) = 0 AndAlso Not CBool(oRow("AllowDBNull")) AndAlso Not oRow.IsNull("BaseTableName") Then
                    Using oCommand As New SqliteCommand("SELECT COUNT(*) FROM pragma_table_info(@p0) WHERE name = @p1 COLLATE NOCASE AND [notnull] = 1", moCommand.Connection)
                        oCommand.Parameters.AddWithValue("@p0", oRow("BaseTableName"))
                        oCommand.Parameters.AddWithValue("@p1", oRow("BaseColumnName"))
                        oRow("AllowDBNull") = CLng(oCommand.ExecuteScalar()) = 0
                    End Using
                End If
                oRow("DataType") = GetFieldType(CInt(oRow("ColumnOrdinal")))
                If (muBehavior And CommandBehavior.KeyInfo) = 0 Then oRow("IsKey") = False : oRow("IsUnique") = False
            Next
            Return oSchema
        End Function

        Public Overrides Function GetValues(ByVal oValues() As Object) As Integer
            Dim iCount As Integer = Math.Min(oValues.Length, FieldCount)
            For i As Integer = 0 To iCount - 1
                oValues(i) = GetValue(i)
            Next
            Return iCount
        End Function

        Default Public Overrides ReadOnly Property Item(ByVal i As Integer) As Object
            Get
                Return GetValue(i)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ByVal sName As String) As Object
            Get
                Return GetValue(GetOrdinal(sName))
            End Get
        End Property

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return moReader.Depth
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return moReader.FieldCount
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return moReader.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return moReader.IsClosed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return moReader.RecordsAffected
            End Get
        End Property

        Public Overrides Sub Close()
            moReader.Close()
            moCommand.Connection = Nothing
        End Sub

        Public Overrides Function Read() As Boolean
            Return moReader.Read()
        End Function

        Public Overrides Function NextResult() As Boolean
            Return moReader.NextResult()
        End Function

        Public Overrides Function IsDBNull(ByVal i As Integer) As Boolean
            Return moReader.IsDBNull(i)
        End Function

        Public Overrides Function GetName(ByVal i As Integer) As String
            Return If(mbTSql, moReader.GetName(i), Names()(i))
        End Function

        ' As Jet names them: a name two columns of a join share is given with its table (Feeds.FeedName).
        Private Function Names() As String()
            If masNames Is Nothing Then
                Dim asNames() As String = Enumerable.Range(0, moReader.FieldCount).Select(Function(i) moReader.GetName(i)).ToArray()
                Dim oSchema As DataTable = Nothing
                masNames = asNames.ToArray()
                For i As Integer = 0 To asNames.Length - 1
                    If asNames.Count(Function(s) String.Equals(s, asNames(i), StringComparison.OrdinalIgnoreCase)) > 1 Then
                        If oSchema Is Nothing Then oSchema = moReader.GetSchemaTable()
                        masNames(i) = oSchema.Rows(i)("BaseTableName") & "." & asNames(i)
                    End If
                Next
            End If
            Return masNames
        End Function

        Public Overrides Function GetOrdinal(ByVal sName As String) As Integer
            Return moReader.GetOrdinal(sName)
        End Function

        Public Overrides Function GetDataTypeName(ByVal i As Integer) As String
            Return moReader.GetDataTypeName(i)
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me)
        End Function

        Public Overrides Function GetBytes(ByVal i As Integer, ByVal lOffset As Long, ByVal oBuffer() As Byte, ByVal iBufferOffset As Integer, ByVal iLength As Integer) As Long
            Return moReader.GetBytes(i, lOffset, oBuffer, iBufferOffset, iLength)
        End Function

        Public Overrides Function GetChars(ByVal i As Integer, ByVal lOffset As Long, ByVal oBuffer() As Char, ByVal iBufferOffset As Integer, ByVal iLength As Integer) As Long
            Return moReader.GetChars(i, lOffset, oBuffer, iBufferOffset, iLength)
        End Function

        Public Overrides Function GetBoolean(ByVal i As Integer) As Boolean
            Return CBool(GetValue(i))
        End Function

        Public Overrides Function GetByte(ByVal i As Integer) As Byte
            Return CByte(GetValue(i))
        End Function

        Public Overrides Function GetChar(ByVal i As Integer) As Char
            Return CChar(GetValue(i))
        End Function

        Public Overrides Function GetDateTime(ByVal i As Integer) As Date
            Return CDate(GetValue(i))
        End Function

        Public Overrides Function GetDecimal(ByVal i As Integer) As Decimal
            Return CDec(GetValue(i))
        End Function

        Public Overrides Function GetDouble(ByVal i As Integer) As Double
            Return CDbl(GetValue(i))
        End Function

        Public Overrides Function GetFloat(ByVal i As Integer) As Single
            Return CSng(GetValue(i))
        End Function

        Public Overrides Function GetGuid(ByVal i As Integer) As Guid
            Return moReader.GetGuid(i)
        End Function

        Public Overrides Function GetInt16(ByVal i As Integer) As Short
            Return CShort(GetValue(i))
        End Function

        Public Overrides Function GetInt32(ByVal i As Integer) As Integer
            Return CInt(GetValue(i))
        End Function

        Public Overrides Function GetInt64(ByVal i As Integer) As Long
            Return CLng(GetValue(i))
        End Function

        Public Overrides Function GetString(ByVal i As Integer) As String
            Return CStr(GetValue(i))
        End Function

    End Class


    Public NotInheritable Class OleDbDataReader
        Inherits SqliteBackedDataReader

        Friend Sub New(ByVal oReader As SqliteDataReader, ByVal oCommand As SqliteCommand, ByVal uBehavior As CommandBehavior)
            MyBase.New(oReader, oCommand, uBehavior, False)
        End Sub

    End Class

End Namespace
