Imports System.IO
Imports Xunit
Imports PriroZo

' Access files through PriroZo.cDatabase, as its callers use it, on the Jet OLE DB stand-in
' (stubs/OleDb), which keeps them as SQLite files.
Public Class OleDbTests
    ''' <summary>
    ''' xUnit builds a new class instance for each test, so each test gets its own temporary folder
    ''' and database file.
    ''' </summary>
    Private ReadOnly msDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "oledb" & Guid.NewGuid().ToString("N"))).FullName
    Private ReadOnly moDb As New cDatabase With {.DatabaseType = mCommonGlobals.DataSourceType.Access, .MDBPath = Path.Combine(msDir, "user.jalnenex_feedbank")}

    ' An empty file is an empty database; the table is made and filled with Jet SQL.
    Public Sub New()
        ' This is set only when nothing set it earlier, and it points at the LanguageFile folder
        ' beside the test assembly.
        If String.IsNullOrEmpty(cLangInitialize.LanguageFilePath) Then
            cLangInitialize.LanguageFilePath = Path.Combine(Path.GetDirectoryName(GetType(OleDbTests).Assembly.Location), "LanguageFile")
        End If
        File.WriteAllBytes(moDb.MDBPath, {})
        ' Every test relies on this open connection, and a failure shows ErrorMsg.
        Assert.True(moDb.OpenConnection(), moDb.ErrorMsg)
        ' ID is a COUNTER, so Corn and Oats get IDs 1 and 2, which later tests depend on.
        Exec("CREATE TABLE Feeds (ID COUNTER PRIMARY KEY, Name TEXT(50), Active YESNO, Added DATETIME, Price Number)")
        Assert.Equal(1, Exec("INSERT INTO Feeds (Name, Active, Added, Price) VALUES ('Corn', True, #5/22/2025#, 1.5)"))
        Exec("INSERT INTO Feeds (Name, Active, Added, Price) VALUES ('Oats', False, #12/1/2024 13:30:00#, 3)")
    End Sub

    ''' <summary>
    ''' The result depends on uType: an affected-row count, a scalar value or a reader. Any SQL
    ''' error fails the test with the SQL text appended.
    ''' </summary>
    Private Function Exec(ByVal sSql As String, Optional ByVal uType As mCommonGlobals.CommandType = mCommonGlobals.CommandType.ExecuteNonQuery) As Object
        Exec = moDb.ExecuteQuery(uType, sSql)
        Assert.True(moDb.ErrorMsg = "", moDb.ErrorMsg & " " & sSql)
    End Function

    <Fact>
    Public Sub JetTable_ReadsBackWithJetTypes()
        ' GetDataSet carries the schema, so the primary key and the 50-character limit from
        ' TEXT(50) come back.
        Dim oTable As DataTable = moDb.GetDataSet("SELECT * FROM Feeds ORDER BY ID", "Feeds").Tables(0)
        Assert.Equal("ID", oTable.PrimaryKey(0).ColumnName)
        Assert.Equal(50, oTable.Columns("Name").MaxLength)
        Assert.Equal(True, oTable.Rows(0)("Active"))
        ' A time written as 13:30 reads back as 1:30 PM on the same day.
        Assert.Equal(#12/1/2024 1:30:00 PM#, oTable.Rows(1)("Added"))
        ' 'CORN' finds 'Corn', so text comparison ignores case. The count is 1.
        Assert.Equal(1, CInt(Exec("SELECT COUNT(*) FROM Feeds WHERE Active = True AND Name = 'CORN'", mCommonGlobals.CommandType.ExecuteScalar)))
        ' Only Oats was added before the cut-off, so it is the first row read.
        Dim oReader As IDataReader = Exec("SELECT Name FROM Feeds WHERE Added < #1/1/2025#", mCommonGlobals.CommandType.ExecuteReader)
        Assert.True(oReader.Read())
        Assert.Equal("Oats", oReader("Name"))
        oReader.Close()
    End Sub

    <Fact>
    Public Sub SaveToDatabase_UpdatesInsertsWithNewIdentity_Deletes()
        Dim iIdentity As Integer
        ' The handler records the identity given to a row inserted during the save.
        AddHandler moDb.IdentityGenerated, Sub(oRow As DataRow, iValue As Integer) iIdentity = iValue
        Dim oTable As DataTable = moDb.GetDataSet("SELECT * FROM Feeds ORDER BY ID", "Feeds").Tables(0)
        oTable.Rows(0)("Price") = 9.5
        oTable.Rows(1).Delete()
        ' ID is left as Nothing for the counter to assign. IDs 1 and 2 are taken, so Barley gets 3
        ' even though row 2 is deleted.
        oTable.Rows.Add(Nothing, "Barley", True, Now, 2)
        ' This one call applies the update, the delete and the insert.
        Assert.True(moDb.Save_To_Database(oTable, "SELECT * FROM Feeds"), moDb.ErrorMsg)
        Assert.Equal(3, iIdentity)
        Dim oSaved As DataTable = moDb.GetDataTableUsingDataReader("SELECT Name, Price FROM Feeds ORDER BY ID", "Feeds")
        Assert.Equal(2, oSaved.Rows.Count)
        Assert.Equal(9.5, oSaved.Rows(0)("Price"))
        Assert.Equal("Barley", oSaved.Rows(1)("Name"))
    End Sub

    <Fact>
    Public Sub RolledBackTransaction_LeavesNothing()
        Assert.True(moDb.BeginTrans())
        Exec("DELETE * FROM Feeds")
        Assert.True(moDb.RollbackTrans())
        ' The delete inside the transaction was undone, so both rows remain.
        Assert.Equal(2, CInt(Exec("SELECT COUNT(*) FROM Feeds", mCommonGlobals.CommandType.ExecuteScalar)))
    End Sub

    ' UPDATE ... INNER JOIN ... SET is Jet's own; only the joined row changes.
    <Fact>
    Public Sub UpdateInnerJoin_ChangesJoinedRowsOnly()
        Exec("CREATE TABLE Prices (Name TEXT(50), NewPrice Number)")
        Exec("INSERT INTO Prices VALUES ('Corn', 2.5)")
        ' Only Corn has a Prices row, so one row is affected and Oats keeps 3.
        Assert.Equal(1, Exec("UPDATE Feeds INNER JOIN Prices ON (Feeds.Name = Prices.Name) SET Feeds.Price = Prices.NewPrice"))
        Assert.Equal(2.5, Exec("SELECT Price FROM Feeds WHERE Name = 'Corn'", mCommonGlobals.CommandType.ExecuteScalar))
        Assert.Equal(3.0, Exec("SELECT Price FROM Feeds WHERE Name = 'Oats'", mCommonGlobals.CommandType.ExecuteScalar))
    End Sub

    ' Jet fills INSERT INTO t SELECT ... by the names the SELECT gives, not by position.
    <Fact>
    Public Sub InsertSelectWithoutColumns_FillsByName()
        Exec("CREATE TABLE Copies (Extra TEXT(10), Price Number, Name TEXT(50))")
        ' Copies has Extra, Price and Name. The SELECT names only Price and Name, so Extra stays
        ' null and Corn's 1.5 doubled lands in Price as 3.0.
        Assert.Equal(1, Exec("INSERT INTO Copies SELECT Price * 2 AS Price, Feeds.Name FROM Feeds WHERE Name = 'Corn'"))
        Dim oRow As DataRow = moDb.GetDataTableUsingDataReader("SELECT * FROM Copies", "Copies").Rows(0)
        Assert.Equal({DBNull.Value, 3.0, "Corn"}, oRow.ItemArray)
    End Sub

    ' As in Jet, a transaction left open does not lock out another connection's writes, and a copy
    ' of the file holds what closed connections wrote, while one is still open; once all are
    ' closed, no WAL is left beside it.
    <Fact>
    Public Sub OpenTransaction_LetsOthersWrite_FileCopiesWhole()
        Dim sCopy As String = Path.Combine(msDir, "copy.mdb")
        ' This is a second object on the same file, with its own connection.
        Dim oOther As New cDatabase With {.DatabaseType = mCommonGlobals.DataSourceType.Access, .MDBPath = moDb.MDBPath}
        Assert.True(moDb.BeginTrans())
        ' The transaction has read the table before the other connection writes.
        Exec("SELECT COUNT(*) FROM Feeds", mCommonGlobals.CommandType.ExecuteScalar)
        ' Each statement changes one row: the delete removes Oats, and the update then finds only
        ' Corn to set to 4.
        For Each sSql As String In {"DELETE * FROM Feeds WHERE Name = 'Oats'", "UPDATE Feeds SET Price = 4"}
            Assert.True(oOther.OpenConnection())
            Assert.Equal(1, oOther.ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSql))
            oOther.CloseConnection()
            ' Rolling back moDb does not undo oOther's closed-connection writes, as the final sum
            ' shows.
            moDb.RollbackTrans()
        Next
        ' The copy is taken while moDb's connection is still open.
        File.Copy(moDb.MDBPath, sCopy)
        moDb.CloseConnection()
        Assert.False(File.Exists(moDb.MDBPath & "-wal"))
        moDb.MDBPath = sCopy
        Assert.True(moDb.OpenConnection(), moDb.ErrorMsg)
        ' Only Corn at 4 remains in the copy, so the sum is 4.0.
        Assert.Equal(4.0, Exec("SELECT SUM(Price) FROM Feeds", mCommonGlobals.CommandType.ExecuteScalar))
    End Sub

    <Fact>
    Public Sub MissingFile_GivesNotFoundMessage()
        Dim oMissing As New cDatabase With {.DatabaseType = mCommonGlobals.DataSourceType.Access, .MDBPath = Path.Combine(msDir, "none.mdb")}
        Assert.False(oMissing.OpenConnection())
        ' Escaping keeps the dots and separators in the path literal. The message must end with
        ' the quoted path.
        Assert.Matches(".+ '" & Text.RegularExpressions.Regex.Escape(oMissing.MDBPath) & "'$", oMissing.ErrorMsg)
    End Sub

    ' Closing the connection ends a pending transaction, so the next one begins after reopening.
    <Fact>
    Public Sub ClosedInTransaction_NextTransactionBegins()
        Assert.True(moDb.BeginTrans())
        Exec("DELETE * FROM Feeds WHERE Name = 'Oats'")
        ' Closing rolls back the pending Oats delete; otherwise the final count would be 1, not 2.
        moDb.CloseConnection()
        Assert.True(moDb.OpenConnection(), moDb.ErrorMsg)
        Assert.True(moDb.BeginTrans(), moDb.ErrorMsg)
        Exec("DELETE * FROM Feeds")
        Assert.True(moDb.RollbackTrans(), moDb.ErrorMsg)
        Assert.Equal(2, CInt(Exec("SELECT COUNT(*) FROM Feeds", mCommonGlobals.CommandType.ExecuteScalar)))
    End Sub

End Class
