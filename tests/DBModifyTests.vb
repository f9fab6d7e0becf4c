Imports System.IO
Imports Mono.Data.Sqlite
Imports Xunit
Imports DBModifyNet

''' <summary>
''' Tests of DBModifyNet's script runner on empty database files, each in its own temp folder.
''' </summary>
Public Class DBModifyTests
    Private ReadOnly msDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "dbm" & Guid.NewGuid().ToString("N"))).FullName
    ''' <summary>
    ''' A unique log name, because Run finds the log in the startup folder, which all tests share,
    ''' and not in msDir.
    ''' </summary>
    Private ReadOnly msLog As String = "dbm" & Guid.NewGuid().ToString("N") & ".Log"

    ''' <summary>
    ''' Runs before each test and points the language loaders of both PriroZo and DBModifyNet at the
    ''' built files; the DBModifyNet class is reached by name through reflection.
    ''' </summary>
    Public Sub New()
        ' The shipped language files, which the build writes beside the tests.
        Dim sLang As String = Path.Combine(Path.GetDirectoryName(GetType(DBModifyTests).Assembly.Location), "LanguageFile")
        PriroZo.cLangInitialize.LanguageFilePath = sLang
        GetType(cModifyDatabase).Assembly.GetType("DBModifyNet.cLangInitialize").GetProperty("LanguageFilePath").SetValue(Nothing, sLang)
    End Sub

    ' Runs a script with no dialog, as 003's ShowDBModify does, and returns the log it wrote.
    Private Function Run(ByVal sMdb As String, ByVal ParamArray asLines() As String) As String
        ' Each call overwrites m.dat, so a second Run in the same test sees only its own lines.
        File.WriteAllLines(Path.Combine(msDir, "m.dat"), asLines)
        ' DatabaseType is Shared, so it is set on every run; the SQL Server test sets it to
        ' another value.
        cModifyDatabase.DatabaseType = EnumDatabaseType.Access
        Dim o As New cModifyDatabase With {.DatabaseFilePath = sMdb, .DatFilePath = Path.Combine(msDir, "m.dat"), .LogFileName = msLog}
        Assert.True(o.StartDBModification(False))
        Dim sLogPath As String = Path.Combine(Application.StartupPath, msLog)
        Dim sLog As String = File.ReadAllText(sLogPath)
        ' Deleted once read, so the next Run returns only its own log.
        File.Delete(sLogPath)
        Return sLog
    End Function

    <Fact>
    Public Sub Script_BuildsSchema_SkipsOlderLine_LogsMalformedOne_StampsVersion()
        Dim sMdb As String = Path.Combine(msDir, "m.mdb")
        File.WriteAllBytes(sMdb, {})
        ' The first run builds Customer and leaves the database at version 1.1, the version of its
        ' last line.
        Run(sMdb, "; customers",
            "v1.0,2024-01-15,AT,Customer",
            "v1.0,2024-01-15,AF,Customer,Id,Long Integer,NOT NULL",
            "v1.0,2024-01-15,AF,Customer,Name,Text,50,NULL",
            "v1.0,2024-01-15,AF,Customer,Code,Text,10,NOT NULL,UNIQUE",
            "v1.0,2024-01-15,AP,Customer,PK_Customer,Id",
            "v1.1,2024-01-16,AI,Customer,IX_Name,Name")
        ' v1.1 is not newer than the stored 1.1, so it is skipped. v1.2 is applied. v1.3 has too
        ' few fields, so it is logged and does not raise the version, which ends at 1.2.
        Dim sLog As String = Run(sMdb,
            "v1.1,2024-01-16,AF,Customer,Old,Text,10",
            "v1.2,2024-01-17,AF,Customer,Extra,Text,10",
            "v1.3,2024-01-18,XX,Customer")

        Dim oDb As New PriroZo.cDatabase With {.DatabaseType = PriroZo.DataSourceType.Access, .MDBPath = sMdb, .DatabaseName = "m.mdb"}
        Assert.True(oDb.OpenConnection())
        ' WHERE 1=0 returns no rows but still returns the columns, in table order.
        Dim asCols = oDb.GetDataSet("SELECT * FROM Customer WHERE 1=0", "Customer").Tables(0).Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName)
        Assert.Equal({"Id", "Name", "Code", "Extra"}, asCols)
        Assert.Contains(oDb.AccessConnection.GetSchema("Indexes").Rows.Cast(Of DataRow), Function(r) CStr(r("INDEX_NAME")) = "IX_Name")
        Assert.Equal("1.2", oDb.ExecuteQuery(PriroZo.CommandType.ExecuteScalar, "SELECT DBValue FROM DBINFO WHERE DBKey = 'DBVersion'"))
        oDb.CloseConnection()
        Assert.Contains("not enough information: v1.3,2024-01-18,XX,Customer", sLog)
        Assert.DoesNotContain("Customer,Old", sLog)
    End Sub

    ' Versions compare part by part, so a script line of version 2.10 is applied to a database at 2.9.
    <Fact>
    Public Sub Script_LineOfVersionTwoTen_AppliedToDatabaseAtTwoNine()
        Dim sMdb As String = Path.Combine(msDir, "v.mdb")
        File.WriteAllBytes(sMdb, {})
        ' Leaves the database at 2.9.
        Run(sMdb, "v2.9,2024-01-15,AT,Customer", "v2.9,2024-01-15,AF,Customer,Id,Long Integer,NOT NULL")
        ' Read as one decimal number, 2.10 would be below 2.9; compared part by part, 10 is above
        ' 9, so the line is applied.
        Run(sMdb, "v2.10,2024-01-16,AF,Customer,Extra,Text,10")

        Dim oDb As New PriroZo.cDatabase With {.DatabaseType = PriroZo.DataSourceType.Access, .MDBPath = sMdb, .DatabaseName = "v.mdb"}
        Assert.True(oDb.OpenConnection())
        Assert.Equal({"Id", "Extra"}, oDb.GetDataSet("SELECT * FROM Customer WHERE 1=0", "Customer").Tables(0).Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        ' The version is stored as written, "2.10", not as the number 2.1.
        Assert.Equal("2.10", oDb.ExecuteQuery(PriroZo.CommandType.ExecuteScalar, "SELECT DBValue FROM DBINFO WHERE DBKey = 'DBVersion'"))
        oDb.CloseConnection()
    End Sub

    ' On SQL Server (the SqlClient stand-in) each column of a composite primary key is made NOT NULL before the key is
    ' added, as SQL Server refuses a key on a column that allows nulls.
    <Fact>
    Public Sub SqlServer_CompositePrimaryKeyColumnsMadeNotNull()
        ' A fresh database name, 8 hex digits of a GUID, so each run gets a new file in the server
        ' folder.
        Dim sDb As String = "DBM" & Guid.NewGuid().ToString("N").Substring(0, 8)
        File.WriteAllLines(Path.Combine(msDir, "s.dat"), {"v1.0,2024-01-15,AT,Pair", "v1.0,2024-01-15,AF,Pair,A,NVarChar,10",
                                                          "v1.0,2024-01-15,AF,Pair,B,NVarChar,10", "v1.0,2024-01-15,AP,Pair,PK_Pair,A,B"})
        cModifyDatabase.DatabaseType = EnumDatabaseType.SqlServer
        ' The login is not checked, so any id works.
        Dim o As New cModifyDatabase With {.ServerName = "S", .LoginId = "sa", .DatabaseFilePath = sDb, .DatFilePath = Path.Combine(msDir, "s.dat"), .LogFileName = msLog}
        Assert.True(o.StartDBModification(False))
        File.Delete(Path.Combine(Application.StartupPath, msLog))
        ' The database is read directly as a SQLite file, from the folder SqlConnection uses.
        Using oFile As New SqliteConnection("Data Source=" & Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "SqlServer", sDb & ".sqlite") & ";Journal Mode=WAL")
            oFile.Open()
            ' For each column this gives its name, its notnull flag and its place in the key (0 if
            ' none); "A11,B12" means both columns are NOT NULL, with A the first key column and B
            ' the second.
            Using oCommand As New SqliteCommand("SELECT group_concat(name || [notnull] || pk) FROM pragma_table_info('Pair')", oFile)
                Assert.Equal("A11,B12", oCommand.ExecuteScalar())
            End Using
        End Using
    End Sub
End Class
