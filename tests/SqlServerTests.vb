Imports System.IO
Imports Mono.Data.Sqlite
Imports Xunit
Imports LanriVex

' SQL Server as the master's store, on the SqlClient stand-in (stubs/SqlClient), which keeps each
' database as a SQLite file in one folder, whatever the server.
Public Class SqlServerTests
    Private Shared ReadOnly msFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "SqlServer")
    Private ReadOnly msDatabase As String = "FB" & Guid.NewGuid().ToString("N").Substring(0, 8)

    ' SQL Server chosen in Database Settings with a named instance, this test's new database and a SQL login, then
    ' accepted; returns the forms and message boxes that opened.
    Private Function ChooseSqlServer() As List(Of String)
        Dim aArgs() As Object = {""}
        Assert.True(CBool(Invoke(Nothing, "InitMyLanguage")))
        Invoke(Nothing, "SetComponentLanguage", aArgs)
        TalriLio.mGlobal.gsMessageBox_Title = TalriLio.mGlobal.GetLangString(TalriLio.mGlobal.GetLangString(35))
        cInit.Database.CloseConnection()
        Using oForm As New TalriLio.frmDatabaseSettings
            oForm.Show()
            Field(oForm, "rdbSQLServer").Checked = True
            Field(oForm, "txtSQLServerName").Text = "OFFICE\SQLEXPRESS"
            Field(oForm, "txtSQLDatabaseName").Text = msDatabase
            Field(oForm, "txtSQLUserName").Text = "sa"
            Field(oForm, "txtSQLUserPassword").Text = "pw"
            Return Answered(Sub() Invoke(oForm, "btnAccept_Click"))
        End Using
    End Function

    ' The first row of sSql, read straight from this test's database file, opened in WAL as the stand-in opens it: a
    ' connection in another journal mode would have to wait for the program's connections to close.
    Private Function ReadFile(ByVal sSql As String) As Object()
        Using oFile As New SqliteConnection("Data Source=" & Path.Combine(msFolder, msDatabase & ".sqlite") & ";Journal Mode=WAL")
            oFile.Open()
            Using oCommand As New SqliteCommand(sSql, oFile), oRow As SqliteDataReader = oCommand.ExecuteReader()
                Assert.True(oRow.Read())
                Return Enumerable.Range(0, oRow.FieldCount).Select(Function(i) oRow(i)).ToArray
            End Using
        End Using
    End Function

    ' Main's start-up on this test's new SQL Server master: built from AMTSMODIFY_SQL.dat on the user's Yes, then the
    ' SQL Server steps; then the company and user of JobSetup.LogIn.
    Private Sub StartSqlServer()
        Assert.Empty(ChooseSqlServer())
        Dim aArgs() As Object = {""}, asForms As New List(Of String), aoForms As New List(Of Form)
        For Each sStep As String In MainSteps.Split(" "c)
            asForms.AddRange(Answered(Sub() Assert.True(CBool(Invoke(Nothing, sStep, aArgs)), sStep & ": " & CStr(aArgs(0))),
                                      Sub(f)
                                          aoForms.Add(f)
                                          If f.GetType().Name = "frmModifyDatabase" Then CType(Field(f, "btnAccept"), Button).PerformClick() Else Reply(f, DialogResult.Yes)
                                      End Sub))
            If sStep = "CheckSSIReportData" Then
                UseShippedReportDatabase()
            End If
        Next
        Assert.Contains("frmModifyDatabase[]", asForms)
        aoForms.ForEach(Sub(f) f.Dispose()) ' Mono's finalizer of an undisposed dialog can crash the run's exit
        LanriVex.mGlobal.gnFeedbankVersion = 18 ' as main sets it before the licence check
        LogIn("tester")
    End Sub

    ' Job: a new SQL Server master is chosen; main's start-up builds it from AMTSMODIFY_SQL.dat on the user's Yes and
    ' runs the SQL Server steps; a mill and a feed are added and read back from the database's file.
    <Fact>
    Public Sub SqlServer_ChosenStartedAndKeepsMillAndFeed()
        Try
            StartSqlServer()
            AddDefaultMill("Main")
            Dim oFeeds As New cFeed_Master, i As Integer
            oFeeds.AddFeed(i, "Corn", "Corn1", "M1")
            oFeeds.FeedType(i) = "Energy"
            oFeeds.FeedPrice(i) = 100
            oFeeds.IsFeedEdited(i) = True
            Assert.True(oFeeds.SaveFeedDetails(), oFeeds.ErrorMessage)
            Assert.Equal({"Main", "Corn", 100.0F, 2L}, ReadFile("SELECT Mills.Mill, Feeds.Name, Feeds.Price, (SELECT COUNT(*) FROM DBInfo WHERE DBKey IN ('ProductTypesSQL', 'NoNullColumns')) " &
                                                             "FROM Mills INNER JOIN Feeds ON Feeds.Mill_ID = Mills.Mill_ID"))
        Finally
            Invoke(Nothing, "SaveKeyToConfig", "DatabaseType", "2")
            cInit.Database.CloseConnection()
        End Try
    End Sub

    ' On a SQL Server master with a feed, the one-time step that sets the feeds' JALNENEX create date runs under a
    ' day-first culture (de-DE): it succeeds and the date is 1 January 1900.
    <Fact>
    Public Sub SqlServer_CreateDateStepUnderGermanCulture_Sets1900()
        Dim oCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture, aArgs() As Object = {""}
        Try
            StartSqlServerWithFeeds("Corn")
            Query("DELETE FROM DBInfo WHERE DBKey = 'UPDAMTSSourceID'")
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Assert.True(CBool(Invoke(Nothing, "UpdateJALNENEXSourceIDNameAndCreateDate", aArgs)), CStr(aArgs(0)))
            Assert.Equal({CObj(#1/1/1900#), "True"}, ReadFile("SELECT JALNENEX_CreateDate, (SELECT DBValue FROM DBInfo WHERE DBKey = 'UPDAMTSSourceID') FROM Feeds"))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = oCulture
            Invoke(Nothing, "SaveKeyToConfig", "DatabaseType", "2")
            cInit.Database.CloseConnection()
        End Try
    End Sub

    ' On a SQL Server master, the one-time steps that turn DHA and EPA into %TFA and then zero them where TFA or EE is 0
    ' run: Corn's DHA 2 becomes 100 and its EPA stays 0, Soy (TFA 0) gets 0.
    <Fact>
    Public Sub SqlServer_DHAAndEPAZeroStep_KeepsOtherFeedsValues()
        Dim aArgs() As Object = {""}
        Try
            StartSqlServerWithFeeds("Corn", "Soy")
            Query("UPDATE Feeds_Data_1 SET TFA_EE = 50, EE = 4 WHERE Name = 'Corn'")
            Query("UPDATE Feeds_Data_1 SET TFA_EE = 0, EE = 4 WHERE Name = 'Soy'")
            Query("UPDATE Feeds_Data_3 SET DHA = 2, EPA = 3")
            Query("UPDATE Feeds_Data_3 SET EPA = 0 WHERE Name = 'Corn'")
            Query("DELETE FROM DBInfo WHERE DBKey IN ('2DHA Updated', '2EPA Updated', '2DHA Updated 0', '2EPA Updated 0')")
            Assert.True(CBool(Invoke(Nothing, "UpdateDHAAndEPAValuesToPerTFA", aArgs)), CStr(aArgs(0)))
            Assert.True(CBool(Invoke(Nothing, "UpdateDHAAndEPAValuesToPerTFA0", aArgs)), CStr(aArgs(0)))
            Assert.Equal({"100.0,0.0", "0.0,0.0"}, ReadFile("SELECT (SELECT DHA || ',' || EPA FROM Feeds_Data_3 WHERE Name = 'Corn'), (SELECT DHA || ',' || EPA FROM Feeds_Data_3 WHERE Name = 'Soy')"))
        Finally
            Invoke(Nothing, "SaveKeyToConfig", "DatabaseType", "2")
            cInit.Database.CloseConnection()
        End Try
    End Sub

    ' On a SQL Server master, the one-time OtherLipid and Display_Formula steps leave rows with no match as they are: a
    ' Feeds_Data_1 row without Feeds_Data_3 keeps OtherLipid 7, a composite not saved as a feed keeps its formula flag.
    <Fact>
    Public Sub SqlServer_OtherLipidAndDisplayFormulaSteps_KeepUnmatchedRows()
        Dim aArgs() As Object = {""}
        Try
            StartSqlServer()
            Query("INSERT INTO Feeds_Data_1 (Name, SourceID, Mill_ID, OtherLipid) VALUES ('Gone', 'Gone1', 'M1', 7)")
            Query("INSERT INTO Composite_Feeds_Data (Name, SourceID, Mill_ID, FeedName, FeedSourceID, FeedMill_ID, Lab, LabSampleID, JALNENEX_SourceID, JALNENEX_Name, Display_Formula) " &
                  "VALUES ('Mix', 'Mix1', 'M1', 'Corn', 'Corn1', 'M1', '', '', '', '', 1)")
            Query("DELETE FROM DBInfo WHERE DBKey IN ('2OtherLipid', 'DisplayFormula')")
            Assert.True(CBool(Invoke(Nothing, "UpdateOtherLipidValues", aArgs)), CStr(aArgs(0)))
            Assert.True(CBool(Invoke(Nothing, "UpdateDisplayFormulaInCompositeFeedsData", aArgs)), CStr(aArgs(0)))
            Assert.Equal({CObj(7.0F), True}, ReadFile("SELECT (SELECT OtherLipid FROM Feeds_Data_1 WHERE Name = 'Gone'), (SELECT Display_Formula FROM Composite_Feeds_Data)"))
        Finally
            Invoke(Nothing, "SaveKeyToConfig", "DatabaseType", "2")
            cInit.Database.CloseConnection()
        End Try
    End Sub

    ' The server's folder cannot be made (a file holds its name): Accept shows the program's own message.
    <Fact>
    Public Sub SqlServer_UnreachableFolder_GivesProgramsMessage()
        Dim bAside As Boolean = Directory.Exists(msFolder)
        If bAside Then Directory.Move(msFolder, msFolder & ".aside")
        Directory.CreateDirectory(Path.GetDirectoryName(msFolder))
        File.WriteAllText(msFolder, "")
        Try
            Assert.Contains("Error while preparing the database connection.", Assert.Single(ChooseSqlServer()))
        Finally
            File.Delete(msFolder)
            If bAside Then Directory.Move(msFolder & ".aside", msFolder)
        End Try
    End Sub

    ' A new SQL Server master with mill M1 and an Energy feed of each name saved at it.
    Private Sub StartSqlServerWithFeeds(ByVal ParamArray asFeeds() As String)
        StartSqlServer()
        AddDefaultMill()
        Dim oFeeds As New cFeed_Master, i As Integer
        For Each sFeed As String In asFeeds
            oFeeds.AddFeed(i, sFeed, sFeed & "1", "M1")
            oFeeds.FeedType(i) = "Energy"
            oFeeds.IsFeedEdited(i) = True
        Next
        Assert.True(oFeeds.SaveFeedDetails(), oFeeds.ErrorMessage)
    End Sub

    ' On a new SQL Server master the master feedbank's type list offers the Access templates' 18
    ' feed types between All and Other, and an Energy feed at mill M1 is found by its search.
    <Fact>
    Public Sub SqlServer_MasterFeedbankOffersTemplatesFeedTypes()
        Try
            StartSqlServerWithFeeds("Corn")
            Using oForm As New TalriLio.frmMasterFeedbank
                oForm.Show()
                Dim oMills As CheckedListBox = CType(Field(oForm, "chklistMill"), CheckedListBox), oTypes As CheckedListBox = CType(Field(oForm, "chklistFeedtype"), CheckedListBox)
                Assert.Equal(20, oTypes.Items.Count)
                Assert.Contains(TalriLio.mGlobal.GetLangString(876), oTypes.Items.Cast(Of String))
                oMills.SetItemChecked(oMills.Items.IndexOf("M1"), True)
                oTypes.SetItemChecked(0, True)
                oTypes.SelectedIndex = 0
                CType(Field(oForm, "cmbSearchIn"), ComboBox).SelectedIndex = 0
                CType(Field(oForm, "txtSearchFor"), TextBox).Text = "Corn"
                Assert.Empty(Answered(Sub() CType(Field(oForm, "btnSearch"), Button).PerformClick()))
                Assert.Equal("Corn", CStr(Assert.Single(CType(Field(oForm, "grdMasterFeeds"), DataGridView).Rows.Cast(Of DataGridViewRow)).Cells("Name").Value))
            End Using
        Finally
            Invoke(Nothing, "SaveKeyToConfig", "DatabaseType", "2")
            cInit.Database.CloseConnection()
        End Try
    End Sub

    ' On a new SQL Server master, Log Handling archives and Clear Log clears a date range's log
    ' rows (the session's) and leaves the 2020 rows of both tables.
    <Fact>
    Public Sub SqlServer_UserLogDateRangeArchivedAndCleared()
        Try
            StartSqlServer()
            Assert.True(cInit.UserLog.SaveToLog())
            Using oFile As New SqliteConnection("Data Source=" & Path.Combine(msFolder, msDatabase & ".sqlite") & ";Journal Mode=WAL")
                oFile.Open()
                Using oCommand As New SqliteCommand("INSERT INTO UserLog VALUES (100, 'old', '2020-01-01 10:00:00', '2020-01-01 11:00:00', ''); " &
                                                    "INSERT INTO UserLogArchived VALUES (100, 'old', '2020-01-01 10:00:00', '2020-01-01 11:00:00', '')", oFile)
                    oCommand.ExecuteNonQuery()
                End Using
            End Using
            Dim aoForms As New List(Of Form) From {New TalriLio.frmLogHandling, New TalriLio.frmClearLog}
            For Each oForm As Form In aoForms.ToList
                oForm.Show()
                Field(oForm, "chkFromDate").Checked = True
                Field(oForm, "chkToDate").Checked = True
                Field(oForm, "dtpToDate").Value = Today.AddDays(1)
                Answered(Sub() Invoke(oForm, "btnAccept_Click"), Sub(f)
                                                                    aoForms.Add(f)
                                                                    Reply(f, DialogResult.OK)
                                                                End Sub)
            Next
            aoForms.ForEach(Sub(f) f.Dispose()) ' Mono's finalizer of an undisposed dialog can crash the run's exit
            Assert.Equal({"old", "old"}, ReadFile("SELECT (SELECT group_concat(user_id) FROM UserLog), (SELECT group_concat(user_id) FROM UserLogArchived)"))
        Finally
            Invoke(Nothing, "SaveKeyToConfig", "DatabaseType", "2")
            cInit.Database.CloseConnection()
        End Try
    End Sub

    ' On a new SQL Server master, Feedbank Reports > New with a name makes the format (no "already in
    ' use"), and it is saved with its .RFT path.
    <Fact>
    Public Sub SqlServer_NewReportFormatSaved()
        Try
            StartSqlServer()
            Using oForm As New TalriLio.frmFeedbankReport
                oForm.Show()
                Assert.Single(Answered(Sub() Invoke(oForm, "mnuNew_Click"), Sub(f) Reply(f, DialogResult.OK, msDatabase)))
                For i As Integer = 0 To 3
                    Field(oForm, "grdComponentdetails").Rows(i).Cells("ColumnNo").Value = CStr(i + 1)
                Next
                Assert.Empty(Answered(Sub() Invoke(oForm, "mnuSaveReport_Click")))
            End Using
            Assert.Equal(Application.StartupPath & "\" & msDatabase & ".RFT", Query("SELECT Report_path FROM FeedbankReportFormat WHERE Report_Name = '" & msDatabase & "'"))
        Finally
            Invoke(Nothing, "SaveKeyToConfig", "DatabaseType", "2")
            cInit.Database.CloseConnection()
            File.Delete(Path.Combine(Application.StartupPath, msDatabase & ".RFT"))
        End Try
    End Sub
End Class
