Imports System.IO
Imports Xunit
Imports AlneRen

''' <summary>
''' Tests of AlneRen's feedbank class and two of its startup helpers. xUnit builds a new instance
''' for each test, so each test gets its own msDir and its own master database.
''' </summary>
Public Class AlneRenTests
    ''' <summary>
    ''' The "N" format writes the GUID as 32 hex digits with no hyphens, so the folder name is
    ''' unique and can be used in a path.
    ''' </summary>
    Private ReadOnly msDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "ar" & Guid.NewGuid().ToString("N"))).FullName
    ''' <summary>
    ''' Set by NewMasterWithFeedTables, which each database test calls first; RunSql uses it.
    ''' </summary>
    Private moDb As PriroZo.cDatabase

    ' Runs one statement on the master database; a query gives its first column, comma-joined.
    Private Function RunSql(ByVal sSql As String) As String
        ' The connection is opened and closed around every statement, so each call stands on its
        ' own and none stays open between steps.
        moDb.OpenConnection()
        Dim oTable As DataTable = moDb.GetDataTableUsingDataReader(sSql, "t")
        ' Any failed statement fails the test here, so setup SQL such as the trigger below must
        ' succeed.
        Assert.Equal("", moDb.ErrorMsg)
        moDb.CloseConnection()
        ' A statement that returns no rows gives ""; rows Corn, Soy and Wheat give
        ' "Corn,Soy,Wheat".
        Return String.Join(",", oTable.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
    End Function

    ' A new master holding the feed tables, empty.
    Private Sub NewMasterWithFeedTables()
        ' Zero bytes make an empty file, which SQLite opens as a database with no tables.
        File.WriteAllBytes(Path.Combine(msDir, "master.mdb"), {})
        moDb = New PriroZo.cDatabase With {.DatabaseType = PriroZo.DataSourceType.Access, .MDBPath = Path.Combine(msDir, "master.mdb"), .DatabaseName = "master.mdb"}
        ' Every feed table has the same three text columns under one key, so a name may repeat at
        ' another mill or source but not at the same one; the failure test depends on this.
        For Each sTable As String In {"Feeds", "Feeds_Data_1", "Feeds_Data_2", "Feeds_Data_3", "Default_Jalnenex", "Composite_Feeds_Data"}
            RunSql("CREATE TABLE " & sTable & " (Name Text(50), Mill_ID Text(10), SourceID Text(10), CONSTRAINT PK_" & sTable & " PRIMARY KEY (Name, Mill_ID, SourceID))")
        Next
        ' FeedName is part of this key as well, and it is the column the trim test checks here.
        RunSql("CREATE TABLE Composite_Feeds (Name Text(50), FeedName Text(50), Mill_ID Text(10), SourceID Text(10), CONSTRAINT PK_CF PRIMARY KEY (Name, FeedName, Mill_ID, SourceID))")
    End Sub

    <Fact>
    Public Sub Feedbanks_ListSaveClear_AndFeedNamesLoseLeadingSpaces()
        NewMasterWithFeedTables()
        ' Index is bracketed because it is a reserved word in the SQL.
        RunSql("CREATE TABLE UserFeedbankDetails (Feedbank_Id Long CONSTRAINT PK_UFB PRIMARY KEY, Feedbank_Name Text(50), Feedbank_Path Text(255), [Index] Long)")
        RunSql("INSERT INTO UserFeedbankDetails VALUES (1, 'North', 'C:\FB\North.mdb', 1)")
        RunSql("INSERT INTO UserFeedbankDetails VALUES (2, 'South', 'C:\FB\South.mdb', 2)")
        ' Two, one and no leading spaces: once trimmed, they sort as Corn, Soy, Wheat.
        For Each sFeed As String In {"  Corn", " Soy", "Wheat"}
            RunSql("INSERT INTO Feeds VALUES ('" & sFeed & "', 'M1', 'S1')")
            RunSql("INSERT INTO Feeds_Data_1 VALUES ('" & sFeed & "', 'M1', 'S1')")
        Next
        RunSql("INSERT INTO Composite_Feeds VALUES ('  Corn', '  Corn', 'M1', 'S1')")

        Dim o As New cJALNENEXUserFeedbankDetails With {.Database = moDb}
        Assert.True(o.GetJALNENEXUserFeedbanks())
        Assert.Equal({"North", "South"}, o.UserFeedbankData.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Feedbank_Name"))))
        ' Rows(1) is the second row, South, whose Feedbank_Id is 2, hence the check on id 2 below.
        o.UserFeedbankData.Rows(1)("Feedbank_Name") = "East"
        Assert.True(o.SaveJALNENEXUserFeedbanks())
        Assert.Equal("East", RunSql("SELECT Feedbank_Name FROM UserFeedbankDetails WHERE Feedbank_Id = 2"))
        Assert.True(o.DeleteExistingJALNENEXUserFeedbankDetails())
        Assert.True(o.GetJALNENEXUserFeedbanks())
        Assert.Equal(0, o.UserFeedbankData.Rows.Count)

        Assert.True(o.UpdateFeedNamesWithLeadingSpace())
        For Each sTable As String In {"Feeds", "Feeds_Data_1"}
            Assert.Equal("Corn,Soy,Wheat", RunSql("SELECT Name FROM " & sTable & " ORDER BY Name"))
        Next
        ' The row is found by Name = 'Corn', so both Name and FeedName must have lost their
        ' spaces.
        Assert.Equal("Corn", RunSql("SELECT FeedName FROM Composite_Feeds WHERE Name = 'Corn'"))
    End Sub

    ' " Corn" is to be trimmed but a feed Corn is already at its mill and source, so its reinsert fails; then, Corn
    ' gone, the database refuses to delete " Corn"'s Feeds_Data_1 row. Each time nothing changes and False is returned.
    <Fact>
    Public Sub FeedNamesLeadingSpaces_StepFails_NothingLost()
        NewMasterWithFeedTables()
        For Each sTable As String In {"Feeds", "Feeds_Data_1"}
            RunSql("INSERT INTO " & sTable & " VALUES (' Corn', 'M1', 'S1')")
        Next
        RunSql("INSERT INTO Feeds VALUES ('Corn', 'M1', 'S1')")
        Assert.False(New cJALNENEXUserFeedbankDetails With {.Database = moDb}.UpdateFeedNamesWithLeadingSpace())
        Assert.Equal(" Corn,Corn", RunSql("SELECT Name FROM Feeds ORDER BY Name"))
        Assert.Equal(" Corn", RunSql("SELECT Name FROM Feeds_Data_1"))
        RunSql("DELETE FROM Feeds WHERE Name = 'Corn'")
        ' With Corn deleted, the trimmed insert no longer clashes, so only this trigger can make
        ' the run fail.
        RunSql("CREATE TRIGGER NoDelete BEFORE DELETE ON Feeds_Data_1 BEGIN SELECT RAISE(ABORT, 'in use'); END")
        ' A new object, so ErrorMessage holds only this run's error.
        Dim o As New cJALNENEXUserFeedbankDetails With {.Database = moDb}
        Assert.False(o.UpdateFeedNamesWithLeadingSpace())
        Assert.NotEqual("", o.ErrorMessage)
        Assert.Equal(" Corn", RunSql("SELECT Name FROM Feeds"))
        Assert.Equal(" Corn", RunSql("SELECT Name FROM Feeds_Data_1"))
    End Sub

    <Fact>
    Public Sub Start_WithoutMainProgramConfig_ReportsConfigNotFound()
        Dim oCheck = GetType(cJALNENEXUserFeedbankDetails).Assembly.GetType("AlneRen.mGlobal").GetMethod("CheckAMTSV2ConfigFilePresent", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        ' Holds the ByRef message parameter. MethodInfo.Invoke writes ByRef results back into this
        ' array, so aoArgs(0) holds the message after the call.
        Dim aoArgs() As Object = {""}
        ' The tests reference the main program, so its exe stands beside them: set it aside.
        Dim sExe As String = IO.Path.Combine(Application.StartupPath, "OBVEVEX.1.exe")
        IO.File.Move(sExe, sExe & ".aside")
        Try
            Assert.False(CBool(oCheck.Invoke(Nothing, aoArgs)))
        Finally
            ' In Finally, so the exe is back even when the assertion fails, for the tests run
            ' after this one.
            IO.File.Move(sExe & ".aside", sExe)
        End Try
        Assert.Contains("Not Found", CStr(aoArgs(0)))
    End Sub

    ' A language is loaded, then a reload finds no file (as when a newly chosen language's file is missing): texts
    ' then come as with no language loaded (a numeric id gives ""), not from the emptied loader, which throws.
    <Fact>
    Public Sub Language_ReloadWithoutItsFile_TextsComeAsWithNoLanguage()
        Dim oLang As Type = GetType(cJALNENEXUserFeedbankDetails).Assembly.GetType("AlneRen.cLangInitialize")
        Dim LoadLanguage As Func(Of Boolean) = Function() CBool(oLang.GetMethod("LoadLanguage", AnyMember).Invoke(Nothing, Nothing))
        Dim GetLangString As Func(Of String, String) = Function(sId) CStr(oLang.GetMethod("GetLangString", AnyMember).Invoke(Nothing, {sId}))
        Dim oPath As Reflection.PropertyInfo = oLang.GetProperty("LanguageFilePath", AnyMember)
        Dim sOldPath As Object = oPath.GetValue(Nothing)
        ' The shipped language files beside the test assembly, where the lookup of id 15 below
        ' succeeds.
        oPath.SetValue(Nothing, Path.Combine(Path.GetDirectoryName(GetType(AlneRenTests).Assembly.Location), "LanguageFile"))
        Try
            Assert.True(LoadLanguage())
            Assert.Equal("No feed names need to be updated.", GetLangString("15"))
            ' The temp folder holds no language file, so the reload finds none.
            oPath.SetValue(Nothing, msDir)
            ' Starts True, so the assertion passes only if LoadLanguage really returned False.
            Dim bLoaded As Boolean = True
            Answered(Sub() bLoaded = LoadLanguage())
            Assert.False(bLoaded)
            ' Starts Nothing, so the equality with "" holds only if GetLangString returned it.
            Dim sText As String = Nothing
            Answered(Sub() sText = GetLangString("15"))
            Assert.Equal("", sText)
        Finally
            oPath.SetValue(Nothing, sOldPath)
            ' Resets the shared language state, so tests that follow start from a known state.
            oLang.GetProperty("LanguageLoaded", AnyMember).SetValue(Nothing, False)
        End Try
    End Sub
End Class
