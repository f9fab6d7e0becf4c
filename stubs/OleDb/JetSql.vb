' Part of the stand-in for the Jet OLE DB provider (System.Data.OleDb): turns the Jet SQL the
' program writes into SQLite SQL. It covers what the program's SQL uses: #date# literals, True and
' False, SELECT @@IDENTITY, DELETE * FROM, LEFT(), UPDATE ... INNER JOIN ... SET, DROP INDEX ... ON,
' INSERT INTO ... SELECT without a column list, and the Jet DDL (WITH COMPRESSION, Counter/
' AutoIncrement, Memo, ALTER TABLE ... ALTER COLUMN, ADD and DROP CONSTRAINT). Jet type names stay
' as declared; OleDbDataReader reads them back. The SqlClient stand-in (stubs/SqlClient) has the
' SQL Server SQL the program writes turned here too (bTSql): the same, less what is Jet's own, with
' DROP INDEX table.index and ISO 8601 date literals and, as in both, UPDATE t SET t.x.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend Module JetSql

        Private Const miOptions As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
        Private Const msTextTypes As String = "(TEXT|LONGTEXT|CHAR|VARCHAR|NVARCHAR|NCHAR|STRING|NTEXT)\b(\s*\(\s*\d+\s*\))?"

        ' Dates are stored as text in this form, which sorts and compares in date order.
        Friend Function DateText(ByVal dtValue As Date) As String
            Return dtValue.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        Friend Function ToSqlite(ByVal sJetSql As String, ByVal oConnection As SqliteConnection, ByVal bTSql As Boolean) As String
            Dim oLiterals As New List(Of String)
            Dim oMatch As Match
            ' String literals are set aside so that nothing below changes their text.
            Dim sSql As String = Regex.Replace(sJetSql, "'([^']|'')*'", Function(m As Match)
                                                                             oLiterals.Add(m.Value)
                                                                             Return ChrW(1) & (oLiterals.Count - 1) & ChrW(1)
                                                                         End Function)
            If bTSql Then
                sSql = Regex.Replace(sSql, "^\s*DROP\s+INDEX\s+[^\s.]+\.(\S+)\s*$", "DROP INDEX $1", miOptions)
                ' SQL Server reads an ISO 8601 'yyyy-MM-ddThh:mm:ss' literal as that date; here it is the date's text.
                oLiterals = oLiterals.ConvertAll(Function(s) Regex.Replace(s, "^'(\d{4}-\d\d-\d\d)T(\d\d:\d\d:\d\d)'$", "'$1 $2'"))
            Else
                ' Jet date literals are month/day/year.
                sSql = Regex.Replace(sSql, "#([^#]+)#", Function(m As Match) "'" & DateText(Date.Parse(m.Groups(1).Value, CultureInfo.InvariantCulture)) & "'")
                sSql = Regex.Replace(sSql, "\bTrue\b", "-1", miOptions)
                sSql = Regex.Replace(sSql, "\bFalse\b", "0", miOptions)
                sSql = Regex.Replace(sSql, "^\s*DELETE\s+\*\s+FROM\b", "DELETE FROM", miOptions)
                ' Jet divides as floating point; SQLite divides two whole numbers to a whole number.
                sSql = sSql.Replace("/", "*1.0/")
            End If
            sSql = Regex.Replace(sSql, "@@IDENTITY", "last_insert_rowid()", miOptions)
            sSql = Regex.Replace(sSql, "\bLEFT\s*\(([^,()]+),", "substr($1, 1,", miOptions)
            sSql = Regex.Replace(sSql, "^\s*DROP\s+INDEX\s+(\S+)\s+ON\s+\S+\s*$", "DROP INDEX $1", miOptions)
            If Regex.IsMatch(sSql, "^\s*(CREATE|ALTER)\s+TABLE\b", miOptions) Then
                ' Memo gets a name with text affinity, so SQLite keeps digits in it as text.
                sSql = Regex.Replace(sSql, "\s+WITH\s+COMPRESSION\b", "", miOptions)
                sSql = Regex.Replace(sSql, "([\w\]]\s+)MEMO\b", "$1LONGTEXT", miOptions)
                ' Jet, and SQL Server as installed, compare text without regard to case.
                sSql = Regex.Replace(sSql, "([\w\]]\s+)" & msTextTypes, "$0 COLLATE NOCASE", miOptions)
                ' A Jet Yes/No field is No until it is set (a SQL Server bit is null).
                If Not bTSql Then sSql = Regex.Replace(sSql, "([\w\]]\s+)(BIT|YESNO|LOGICAL|BOOLEAN)\b", "$0 DEFAULT 0", miOptions)
                sSql = Regex.Replace(sSql, "([\w\]]\s+)(COUNTER|AUTOINCREMENT)(\s*\(\s*\d+\s*,\s*\d+\s*\))?(\s+PRIMARY\s+KEY)?", "$1INTEGER PRIMARY KEY AUTOINCREMENT", miOptions)
            End If

            oMatch = Regex.Match(sSql, "^\s*UPDATE\s+(\S+)\s+INNER\s+JOIN\s+(\S+)\s+ON\s+(.+?)\s+SET\s+(.+?)(\s+WHERE\s+(.+))?$", miOptions)
            If oMatch.Success Then
                sSql = UpdateJoin(oConnection, oMatch.Groups(1).Value, oMatch.Groups(2).Value, oMatch.Groups(3).Value, oMatch.Groups(4).Value, oMatch.Groups(6).Value)
            End If
            ' UPDATE t SET t.x = ...: SQLite names the columns it sets without their table.
            oMatch = Regex.Match(sSql, "^\s*UPDATE\s+(\[?\w+\]?)\s+SET\s", miOptions)
            If oMatch.Success Then sSql = Regex.Replace(sSql, "(\bSET\s+|,\s*)" & Regex.Escape(oMatch.Groups(1).Value) & "\.(\[?\w+\]?\s*=)", "$1$2", miOptions)
            ' Jet fills INSERT INTO t SELECT ... by the names the SELECT gives its columns (SQL Server
            ' by their order).
            oMatch = Regex.Match(sSql, "^\s*INSERT\s+INTO\s+(\[[^\]]+\]|[^\s(]+)\s+SELECT\s+(.+?)(\s+FROM\b|$)", miOptions)
            Dim sNames As String = If(oMatch.Success AndAlso Not bTSql, SelectNames(oMatch.Groups(2).Value), Nothing)
            If sNames IsNot Nothing Then sSql = sSql.Insert(oMatch.Groups(1).Index + oMatch.Groups(1).Length, " (" & sNames & ")")
            oMatch = Regex.Match(sSql, "^\s*ALTER\s+TABLE\s+(\[[^\]]+\]|\S+)\s+(.*?)\s*$", miOptions)
            If oMatch.Success Then
                sSql = AlterTable(oConnection, Unbracket(oMatch.Groups(1).Value), oMatch.Groups(2).Value)
            End If

            Return Regex.Replace(sSql, ChrW(1) & "(\d+)" & ChrW(1), Function(m As Match) oLiterals(CInt(m.Groups(1).Value)))
        End Function

        ' UPDATE a INNER JOIN b ON c SET x = y WHERE w becomes UPDATE a SET x = y FROM b WHERE c AND w,
        ' with the table that holds the first column set as a.
        Private Function UpdateJoin(ByVal oConnection As SqliteConnection, ByVal sTable1 As String, ByVal sTable2 As String, ByVal sOn As String, ByVal sSet As String, ByVal sWhere As String) As String
            Dim oFirst As Match = Regex.Match(sSet, "^\s*((\[?\w+\]?)\.)?\[?(\w+)\]?\s*=")
            Dim bSecond As Boolean
            If oFirst.Groups(2).Success Then
                bSecond = String.Compare(Unbracket(oFirst.Groups(2).Value), Unbracket(sTable2), True) = 0
            Else
                bSecond = CLng(Scalar(oConnection, "SELECT COUNT(*) FROM pragma_table_info(@p0) WHERE name = @p1 COLLATE NOCASE", Unbracket(sTable1), oFirst.Groups(3).Value)) = 0
            End If
            sSet = Regex.Replace(sSet, "(^|,)\s*\[?\w+\]?\.(\[?\w+\]?\s*=)", "$1 $2")
            Return "UPDATE " & If(bSecond, sTable2, sTable1) & " SET " & sSet & " FROM " & If(bSecond, sTable1, sTable2) & _
                   " WHERE (" & sOn & ")" & If(sWhere = "", "", " AND (" & sWhere & ")")
        End Function

        ' The names a SELECT list gives its columns (the alias, or the column without its table), or
        ' Nothing when one has none.
        Private Function SelectNames(ByVal sList As String) As String
            Dim oNames As New List(Of String)
            For Each sItem As String In Regex.Split(sList, ",(?![^(]*\))")
                Dim oName As Match = Regex.Match(sItem, "(\bAS\s+|^\s*([\w\[\]]+\.)?)(\[[^\]]+\]|[A-Za-z_]\w*)\s*$", miOptions)
                If Not oName.Success Then Return Nothing
                oNames.Add(oName.Groups(3).Value)
            Next
            Return String.Join(", ", oNames)
        End Function

        ' SQLite alters little in place: a primary key, a changed column, or a new column that is a
        ' key or NOT NULL is made by building the table anew. Other constraints are indexes, as Jet
        ' keeps them.
        Private Function AlterTable(ByVal oConnection As SqliteConnection, ByVal sTable As String, ByVal sAction As String) As String
            Dim oMatch As Match = Regex.Match(sAction, "^ADD\s+CONSTRAINT\s+(\S+)\s+(PRIMARY\s+KEY|UNIQUE|FOREIGN\s+KEY)(\s+CLUSTERED)?\s*\(([^)]*)\)", miOptions)
            If oMatch.Success Then
                If oMatch.Groups(2).Value.ToUpper().StartsWith("P") Then
                    Return Rebuild(oConnection, sTable, "", "", Unbracket(oMatch.Groups(1).Value), oMatch.Groups(4).Value)
                End If
                Return "CREATE " & If(oMatch.Groups(2).Value.ToUpper() = "UNIQUE", "UNIQUE ", "") & "INDEX " & oMatch.Groups(1).Value & _
                       " ON [" & sTable & "] (" & oMatch.Groups(4).Value & ")"
            End If
            oMatch = Regex.Match(sAction, "^DROP\s+CONSTRAINT\s+(\S+)$", miOptions)
            If oMatch.Success Then
                If String.Compare(Unbracket(oMatch.Groups(1).Value), PrimaryKeyName(oConnection, sTable), True) = 0 Then
                    Return Rebuild(oConnection, sTable, "", "", "", "")
                End If
                Return "DROP INDEX " & oMatch.Groups(1).Value
            End If
            oMatch = Regex.Match(sAction, "^(ADD|ALTER)\s+(COLUMN\s+)?(\[[^\]]+\]|\S+)\s+(.*)$", miOptions)
            If oMatch.Success AndAlso (oMatch.Groups(1).Value.ToUpper() = "ALTER" OrElse Regex.IsMatch(oMatch.Groups(4).Value, "PRIMARY\s+KEY|NOT\s+NULL", miOptions)) Then
                Dim sColumn As String = Unbracket(oMatch.Groups(3).Value)
                ' Jet alters only a column the table has.
                If oMatch.Groups(1).Value.ToUpper() = "ALTER" AndAlso CLng(Scalar(oConnection, "SELECT COUNT(*) FROM pragma_table_info(@p0) WHERE name = @p1 COLLATE NOCASE", sTable, sColumn)) = 0 Then Throw New DataException("Field '" & sColumn & "' not found in table '" & sTable & "'.")
                Return Rebuild(oConnection, sTable, sColumn, "[" & sColumn & "] " & oMatch.Groups(4).Value, Nothing, Nothing)
            End If
            Return "ALTER TABLE [" & sTable & "] " & sAction
        End Function

        ' Builds the statements that copy sTable into a new table with sColumn defined as sColumnDef
        ' (added when missing) and the primary key sPKName (Nothing keeps it, "" drops it).
        Private Function Rebuild(ByVal oConnection As SqliteConnection, ByVal sTable As String, ByVal sColumn As String, ByVal sColumnDef As String, ByVal sPKName As String, ByVal sPKColumns As String) As String
            Dim sTableSql As String = "" & Scalar(oConnection, "SELECT sql FROM sqlite_master WHERE type = 'table' AND name = @p0 COLLATE NOCASE", sTable)
            Dim oColumns As New List(Of String)
            Dim oDefs As New List(Of String)
            Dim oKey As New SortedList(Of Integer, String)
            Dim sIndexes As String = ""
            Using oCommand As New SqliteCommand("SELECT name, type, [notnull], dflt_value, pk FROM pragma_table_info(@p0)", oConnection)
                oCommand.Parameters.AddWithValue("@p0", sTable)
                Using oReader As SqliteDataReader = oCommand.ExecuteReader()
                    While oReader.Read()
                        Dim sName As String = oReader.GetString(0)
                        oColumns.Add("[" & sName & "]")
                        If String.Compare(sName, sColumn, True) = 0 Then
                            oDefs.Add(sColumnDef)
                        ElseIf Regex.IsMatch(sTableSql, "\[?" & Regex.Escape(sName) & "\]?\s+INTEGER\s+PRIMARY\s+KEY\s+AUTOINCREMENT", miOptions) Then
                            oDefs.Add("[" & sName & "] INTEGER PRIMARY KEY AUTOINCREMENT")
                        Else
                            oDefs.Add("[" & sName & "] " & oReader.GetString(1) & If(Regex.IsMatch(oReader.GetString(1), "^" & msTextTypes, miOptions), " COLLATE NOCASE", "") & _
                                      If(oReader.GetInt64(2) = 1, " NOT NULL", "") & _
                                      If(oReader.IsDBNull(3), "", " DEFAULT " & oReader.GetString(3)))
                        End If
                        If oReader.GetInt64(4) > 0 Then oKey.Add(CInt(oReader.GetInt64(4)), "[" & sName & "]")
                    End While
                End Using
            End Using
            If Not oColumns.Exists(Function(s) String.Compare(s, "[" & sColumn & "]", True) = 0) AndAlso sColumn <> "" Then oDefs.Add(sColumnDef)
            If sPKName Is Nothing Then
                sPKName = PrimaryKeyName(oConnection, sTable)
                sPKColumns = String.Join(", ", oKey.Values)
            End If
            If sPKColumns <> "" AndAlso Not Regex.IsMatch(String.Join(",", oDefs), "PRIMARY\s+KEY", miOptions) Then
                oDefs.Add("CONSTRAINT [" & sPKName & "] PRIMARY KEY (" & sPKColumns & ")")
            End If
            Using oCommand As New SqliteCommand("SELECT sql FROM sqlite_master WHERE type = 'index' AND sql IS NOT NULL AND tbl_name = @p0 COLLATE NOCASE", oConnection)
                oCommand.Parameters.AddWithValue("@p0", sTable)
                Using oReader As SqliteDataReader = oCommand.ExecuteReader()
                    While oReader.Read()
                        sIndexes &= "; " & oReader.GetString(0)
                    End While
                End Using
            End Using
            Dim sCopied As String = String.Join(", ", oColumns)
            Return "CREATE TABLE [" & sTable & "_jet] (" & String.Join(", ", oDefs) & "); " & _
                   "INSERT INTO [" & sTable & "_jet] (" & sCopied & ") SELECT " & sCopied & " FROM [" & sTable & "]; " & _
                   "DROP TABLE [" & sTable & "]; ALTER TABLE [" & sTable & "_jet] RENAME TO [" & sTable & "]" & sIndexes
        End Function

        ' The name a table's primary key was given in CONSTRAINT name PRIMARY KEY; Jet calls an
        ' unnamed one PrimaryKey.
        Friend Function PrimaryKeyName(ByVal oConnection As SqliteConnection, ByVal sTable As String) As String
            Dim oMatch As Match = Regex.Match("" & Scalar(oConnection, "SELECT sql FROM sqlite_master WHERE type = 'table' AND name = @p0 COLLATE NOCASE", sTable), _
                                              "CONSTRAINT\s+\[?([^\]\s]+)\]?\s+PRIMARY\s+KEY", miOptions)
            Return If(oMatch.Success, oMatch.Groups(1).Value, "PrimaryKey")
        End Function

        Private Function Scalar(ByVal oConnection As SqliteConnection, ByVal sSql As String, ByVal ParamArray oValues() As Object) As Object
            Using oCommand As New SqliteCommand(sSql, oConnection)
                For i As Integer = 0 To oValues.Length - 1
                    oCommand.Parameters.AddWithValue("@p" & i, oValues(i))
                Next
                Return oCommand.ExecuteScalar()
            End Using
        End Function

        Private Function Unbracket(ByVal sName As String) As String
            Return sName.Trim("["c, "]"c)
        End Function

    End Module

End Namespace
