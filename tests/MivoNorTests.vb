Imports System.IO
Imports Xunit
Imports MivoNor
Imports PriroZo

' The earlier report library (report DB 7.0) on report-setup databases built here.
Public Class MivoNorTests
    ''' <summary>
    ''' Each xUnit test runs on a new instance of the class, so every test gets its own fresh folder
    ''' under the temp path. Files with the same name, such as client.mdb, therefore never meet
    ''' across tests or runs.
    ''' </summary>
    Private ReadOnly msDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "mn" & Guid.NewGuid().ToString("N"))).FullName

    Public Sub New()
        ' The language file path is shared static state of the report library. It is pointed at
        ' the LanguageFile folder beside the test assembly before each test, so report code can
        ' load its strings whatever the working directory is.
        MivoNor.cLangInitialize.LanguageFilePath = Path.Combine(Path.GetDirectoryName(GetType(MivoNorTests).Assembly.Location), "LanguageFile")
    End Sub

    ''' <summary>
    ''' Builds the seven column specs of one formatted text block in masTables notation; for
    ''' example, Txt("Title") gives "Title TitleFontName TitleFontSize# TitleBold TitleItalic
    ''' TitleAlign TitleColor# ". The trailing space lets the next spec be appended straight after
    ''' it.
    ''' </summary>
    Private Shared Function Txt(ByVal s As String) As String
        Return $"{s} {s}FontName {s}FontSize# {s}Bold {s}Italic {s}Align {s}Color# "
    End Function

    ' Table name, then its columns in order; # marks a number, ! a key column.
    Private Shared ReadOnly masTables() As String = {
        "tblReportName ReportId#! ReportName Application_Name ReportType SystemReport IsDefault",
        "tblGeneral ReportId#! ReportDesc ReportFontName ReportFontSize# GraphicsFileName GraphicsFileAlign GraphicsFileName2 GraphicsFileAlign2 MarginUnit MarginLeft# MarginRight# MarginTop# MarginBottom# GraphicsMaxHeight# GraphicsMaxWidth# PageLocation DateLocation " &
            Txt("Title") & Txt("Header") & Txt("Footer") & "PrintPortrait " & Txt("Comments") & "NoOfSections#",
        "tblSections ReportId#! SectionId#! SectionVisible SectionName DefFontName TitleText TitleFontSize# TitleFontBold TitleFontItalic TitleAlign TitleColor# TitleWrap ColHeaderFontSize# ColHeaderFontBold ColHeaderFontItalic " &
            "ColHeaderFontColor# ColHeaderWrap DetailFontSize# DetailFontBold DetailFontItalic DetailFontColor# DetailWrap NoOfColumns# NewpageBefore TableBorderStyle# LineSpacing# CustomSpacing# SectionType# PosOnReport SequenceNo#",
        "tblReportDetails ReportId#! SectionId#! ColNumber#! ColDesc ColVisible ColWidth# ColFormat ColText HeaderFont HeaderSize# HeaderBold HeaderAlign HeaderColor# DetailFont DetailSize# DetailBold DetailAlign DetailColor# OrderNo# DetailWidth#",
        "tblCustomerSettings Application_Name! UserName Header Comments CustomerLogoFile CustomerLogoAlignment",
        "UpDatedReports AppName ReportType UpdateVersion#", "DBInfo DBKey! DBValue"}

    ''' <summary>
    ''' Opens a connection of the Access type on a file in the test folder and fails the test with
    ''' the library's message if it cannot. The caller owns the connection and must call
    ''' CloseConnection.
    ''' </summary>
    Private Function Open(ByVal sName As String) As cDatabase
        Dim oDb As New cDatabase With {.DatabaseType = mCommonGlobals.DataSourceType.Access, .MDBPath = Path.Combine(msDir, sName)}
        Assert.True(oDb.OpenConnection(), oDb.ErrorMsg)
        Return oDb
    End Function

    ''' <summary>
    ''' The result is stored in the function name before the check, so scalar results reach the
    ''' caller. Any error the library records fails the test with the SQL text appended, which shows
    ''' which statement broke.
    ''' </summary>
    Private Shared Function Exec(ByVal oDb As cDatabase, ByVal sSql As String, Optional ByVal uType As mCommonGlobals.CommandType = mCommonGlobals.CommandType.ExecuteNonQuery) As Object
        Exec = oDb.ExecuteQuery(uType, sSql)
        Assert.True(oDb.ErrorMsg = "", oDb.ErrorMsg & " " & sSql)
    End Function

    ' One default template 'Tpl' of type 'T': a same-row section 'Head' and a next-row section
    ' 'Rows', two columns each. An old (6.0) database lacks tblPositions.
    Private Function NewDb(ByVal sName As String, Optional ByVal bOld As Boolean = False) As String
        ' Creates an empty file (or truncates an existing one) and releases its handle at once, so
        ' the connection opened next can use it.
        File.Create(Path.Combine(msDir, sName)).Dispose()
        Dim oDb As cDatabase = Open(sName)
        ' Old databases get only the masTables tables; current ones also get tblPositions, which
        ' is appended through Concat with an empty array when bOld is set.
        For Each sTable As String In masTables.Concat(If(bOld, {}, {"tblPositions ReportId#! SectionId#! PositionOnReport!"}))
            ' The first item of a spec is the table name and the rest are columns. Key columns are
            ' those ending in "!" with both markers trimmed, so "ReportId#!" yields the key
            ' "ReportId".
            Dim asCol() As String = sTable.Split(" "c)
            Dim asKey() As String = asCol.Where(Function(s) s.EndsWith("!")).Select(Function(s) s.TrimEnd("#"c, "!"c)).ToArray()
            ' Only "!" is trimmed here, so "#" survives to choose Number over TEXT(255). For
            ' example, "DBInfo DBKey! DBValue" becomes "CREATE TABLE DBInfo (DBKey
            ' TEXT(255),DBValue TEXT(255), PRIMARY KEY (DBKey))". UpDatedReports has no "!"
            ' column, so it gets no key clause.
            Exec(oDb, "CREATE TABLE " & asCol(0) & " (" & String.Join(",", asCol.Skip(1).Select(Function(s) s.TrimEnd("!"c)).Select(Function(s) If(s.EndsWith("#"), s.TrimEnd("#"c) & " Number", s & " TEXT(255)"))) &
                      If(asKey.Any(), ", PRIMARY KEY (" & String.Join(",", asKey) & ")", "") & ")")
        Next
        ' The version the DBCheck tests start from is 6.0 for old databases and 7.0 otherwise;
        ' after an upgrade they expect 7.0 here.
        Exec(oDb, $"INSERT INTO DBInfo VALUES ('DBVersion', '{If(bOld, "6.0", "7.0")}')")
        ' Report 1, Tpl, is both a system report and the default for application JALNENEX and type
        ' T. StartReport finds it by that pair.
        Exec(oDb, "INSERT INTO tblReportName VALUES (1, 'Tpl', 'JALNENEX', 'T', 'Y', 'Y')")
        ' Only these columns are filled and the rest stay null. The title 'Feed report' is the
        ' first line the export test expects, and NoOfSections matches the two sections inserted
        ' below.
        Exec(oDb, "INSERT INTO tblGeneral (ReportId, ReportDesc, MarginLeft, MarginRight, MarginTop, MarginBottom, PageLocation, DateLocation, Title, TitleAlign, PrintPortrait, NoOfSections) " &
                  "VALUES (1, 'Test', 0.5, 0.5, 0.5, 0.5, 'None', 'None', 'Feed report', 'Left', 'Y', 2)")
        ' Each array holds the section id, name, SectionType value and PosOnReport. The id also
        ' serves as SequenceNo, so Head comes before Rows.
        For Each asSec As String() In {({"1", "Head", "2", "RH"}), ({"2", "Rows", "1", "RD"})}
            Exec(oDb, $"INSERT INTO tblSections (ReportId, SectionId, SectionVisible, SectionName, TitleFontSize, TitleAlign, SectionType, PosOnReport, SequenceNo) VALUES (1, {asSec(0)}, 'Y', '{asSec(1)}', 8, 'Left', {asSec(2)}, '{asSec(3)}', {asSec(0)})")
            For iCol As Integer = 1 To 2
                ' ColText is the section name plus the column number (Head1, Head2, Rows1, Rows2).
                ' These texts appear as column headers in the exported file.
                Exec(oDb, "INSERT INTO tblReportDetails (ReportId, SectionId, ColNumber, ColVisible, ColWidth, ColFormat, ColText, HeaderSize, HeaderAlign, DetailSize, DetailAlign, OrderNo, DetailWidth) " &
                          $"VALUES (1, {asSec(0)}, {iCol}, 'Y', 1.5, 'String', '{asSec(1)}{iCol}', 8, 'Left', 8, 'Left', 0, 1)")
            Next
        Next
        Exec(oDb, "INSERT INTO tblCustomerSettings (Application_Name, UserName) VALUES ('JALNENEX', 'Tester')")
        oDb.CloseConnection()
        ' Returns the full path, which callers assign to MDBPath or to the DBCheck paths.
        Return Path.Combine(msDir, sName)
    End Function

    <Fact>
    Public Sub ReportFromDefaultTemplate_ExportsTheFilledSections()
        ' Another test may have left the shared connection open on its own file.
        cReport.Database.CloseConnection()
        ' cReport.Database is shared by all reports, so it is pointed at this test's new file
        ' before StartReport reads the template.
        cReport.Database.DatabaseType = mCommonGlobals.DataSourceType.Access
        cReport.Database.MDBPath = NewDb("rpt.mdb")
        ' With SaveToFile set, the output goes to ExportPath under the template's name, which is
        ' why Tpl.PDF is read at the end.
        Dim oReport As New cReport With {.ApplicationName = "JALNENEX", .ReportType = "T", .SaveToFile = True, .OutPutFormat = EnumOututFormat.PDF, .ExportPath = msDir}
        Assert.True(oReport.StartReport(), oReport.ErrorMessage)
        Assert.Equal("Tpl", oReport.ReportName)
        Assert.True(oReport.StartSection("Head"))
        ' With only a column index, CurrentSection sets the value of the section's single row.
        oReport.CurrentSection(1) = "Mill A"
        oReport.CurrentSection(2) = "2024"
        Assert.True(oReport.EndSection())
        Assert.True(oReport.StartSection("Rows"))
        For Each sFeed As String In {"Corn", "Soy"}
            ' AddRow returns the index of the new row, which the two-argument indexer then uses to
            ' fill that row's cells.
            Dim iRow As Integer = oReport.CurrentSection.AddRow()
            oReport.CurrentSection(1, iRow) = sFeed
            ' The lengths give the expected values: "Corn" is 4 letters, giving "4 kg", and "Soy"
            ' is 3, giving "3 kg".
            oReport.CurrentSection(2, iRow) = sFeed.Length & " kg"
        Next
        Assert.True(oReport.EndSection())
        ' An unknown section name returns False and does not stop the report from ending normally.
        Assert.False(oReport.StartSection("Nope"))
        Assert.True(oReport.EndReport(), oReport.ErrorMessage)
        ' The same-row section is printed one column per line as header and value. A blank line
        ' follows, then the next-row section prints its headers on one line and each row on its
        ' own line. Tabs are turned into "|" to keep the expected strings readable.
        Assert.Equal({"Feed report", "Head1|Mill A", "Head2|2024", "", "Rows1|Rows2", "Corn|4 kg", "Soy|3 kg"},
                     File.ReadAllLines(Path.Combine(msDir, "Tpl.PDF")).Select(Function(s) s.Replace(ControlChars.Tab, "|")))
    End Sub

    <Fact>
    Public Sub DBCheck_UpgradesOldDatabaseAndCopiesNewSystemReports()
        ' The client is an old 6.0 database without tblPositions; the master is current.
        Dim sClient As String = NewDb("client.mdb", True), sMaster As String = NewDb("master.mdb")
        Dim oDb As cDatabase = Open("client.mdb")
        ' Once the client's Tpl is marked as not a system report, any system report found
        ' afterwards must have come from the master.
        Exec(oDb, "UPDATE tblReportName SET SystemReport = 'N'")
        oDb.CloseConnection()
        oDb = Open("master.mdb")
        ' Registers version 1 of application JALNENEX, type T, as updated in the master. The
        ' changed title below then tells the copied report apart.
        Exec(oDb, "INSERT INTO UpDatedReports VALUES ('JALNENEX', 'T', 1)")
        Exec(oDb, "UPDATE tblGeneral SET Title = 'New title'")
        Exec(oDb, "INSERT INTO tblPositions VALUES (1, 1, 'RH')")
        oDb.CloseConnection()
        Dim oCheck As New cDBCheck With {.ClientDatabasePath = sClient, .MasterDatabasePath = sMaster, .ReportDataVersion = "1.0"}
        Assert.True(oCheck.UpdateReportData())
        ' No connection is left open: SQLite keeps a file's -wal only while one is.
        Assert.False(File.Exists(sClient & "-wal") OrElse File.Exists(sMaster & "-wal"))
        Dim sVersion As String = ""
        ' The version read back must equal the ReportDataVersion that UpdateReportData was given.
        Assert.True(oCheck.GetReportDataVersion(sVersion))
        Assert.Equal("1.0", sVersion)
        oDb = Open("client.mdb")
        Assert.Equal("7.0", Exec(oDb, "SELECT DBValue FROM DBInfo WHERE DBKey = 'DBVersion'", mCommonGlobals.CommandType.ExecuteScalar))
        Assert.Equal("New title", Exec(oDb, "SELECT Title FROM tblGeneral INNER JOIN tblReportName ON tblGeneral.ReportId = tblReportName.ReportId WHERE SystemReport = 'Y'", mCommonGlobals.CommandType.ExecuteScalar))
        ' The copied system report is expected to arrive as not default, although the master row
        ' says IsDefault 'Y'.
        Assert.Equal("N", Exec(oDb, "SELECT IsDefault FROM tblReportName WHERE SystemReport = 'Y'", mCommonGlobals.CommandType.ExecuteScalar))
        oDb.CloseConnection()
        ' Only the stored version, 1.0, is accepted; 1.1 is not.
        Assert.True(oCheck.ValidReportDataVersion("1.0"))
        Assert.False(oCheck.ValidReportDataVersion("1.1"))
    End Sub

    ' A master with two versions of type T, whose older one equals the only version of type U, two
    ' system reports of type T and none of type U, over a client whose old system report of T has
    ' the highest ID: T's reports are copied once, each under its own ID with its own rows and none
    ' of the old report's, and U gets no rows of T's.
    <Fact>
    Public Sub DBCheck_CopiesEachPairOnceAndNothingForAPairWithoutReport()
        Dim sClient As String = NewDb("client2.mdb"), sMaster As String = NewDb("master2.mdb")
        Dim oDb As cDatabase = Open("client2.mdb")
        Exec(oDb, "UPDATE tblReportName SET SystemReport = 'N'")
        ' Report ID 2 is above the client's other ID, so a plain "next ID" would collide with it
        ' if the old report's rows were kept.
        Exec(oDb, "INSERT INTO tblReportName VALUES (2, 'Old', 'JALNENEX', 'T', 'Y', 'N')")
        Exec(oDb, "INSERT INTO tblGeneral (ReportId, Title) VALUES (2, 'Old title')")
        oDb.CloseConnection()
        oDb = Open("master2.mdb")
        Exec(oDb, "INSERT INTO UpDatedReports VALUES ('JALNENEX', 'T', 1), ('JALNENEX', 'T', 2), ('JALNENEX', 'U', 1)")
        ' Report 5 is the master's second system report of type T, with its own tblGeneral row
        ' below.
        Exec(oDb, "INSERT INTO tblReportName VALUES (5, 'Tpl2', 'JALNENEX', 'T', 'Y', 'N')")
        Exec(oDb, "INSERT INTO tblGeneral (ReportId, Title) VALUES (5, 'Second')")
        oDb.CloseConnection()
        Assert.True(New cDBCheck With {.ClientDatabasePath = sClient, .MasterDatabasePath = sMaster, .ReportDataVersion = "1.0"}.UpdateReportData())
        oDb = Open("client2.mdb")
        ' The expected counts are two system reports (Tpl and Tpl2) and three tblGeneral rows: the
        ' client's report 1 plus the two copies, with the old report's row gone.
        Assert.Equal("2 3", Exec(oDb, "SELECT COUNT(*) FROM tblReportName WHERE SystemReport = 'Y'", mCommonGlobals.CommandType.ExecuteScalar) & " " &
                     Exec(oDb, "SELECT COUNT(*) FROM tblGeneral", mCommonGlobals.CommandType.ExecuteScalar))
        ' Ordering by ID and joining on ReportId pairs each copied name with its own title.
        Assert.Equal({"Tpl Feed report", "Tpl2 Second"}, oDb.GetDataTableUsingDataReader("SELECT ReportName, Title FROM tblReportName INNER JOIN tblGeneral ON tblReportName.ReportId = tblGeneral.ReportId " &
                     "WHERE SystemReport = 'Y' ORDER BY tblReportName.ReportId", "t").Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & r(1)))
        oDb.CloseConnection()
    End Sub

    ' A same-row section in the page header keeps each whole-number OrderNo group there;
    ' the first group went into the body, which the document clears when it starts.
    <Fact>
    Public Sub SameRowSectionInPageHeader_KeepsEveryGroup()
        cReport.Database.CloseConnection()
        cReport.Database.DatabaseType = mCommonGlobals.DataSourceType.Access
        cReport.Database.MDBPath = NewDb("ph.mdb")
        Dim oDb As cDatabase = Open("ph.mdb")
        ' Moves the Head section into the page header; the rest of the template stays as NewDb
        ' made it.
        Exec(oDb, "UPDATE tblSections SET PosOnReport = 'PH' WHERE SectionId = 1")
        oDb.CloseConnection()
        Dim oReport As New cReport With {.ApplicationName = "JALNENEX", .ReportType = "T", .SaveToFile = True, .OutPutFormat = EnumOututFormat.PDF, .ExportPath = msDir}
        Assert.True(oReport.StartReport(), oReport.ErrorMessage)
        Assert.True(oReport.StartSection("Head"))
        oReport.CurrentSection(1) = "Mill A"
        oReport.CurrentSection(2) = "2024"
        Assert.True(oReport.EndSection())
        Assert.True(oReport.EndReport(), oReport.ErrorMessage)
        ' Only the Head lines and the title line are kept. Both Head lines are expected before the
        ' title, which shows the page header printed every group.
        Assert.Equal({"Head1|Mill A", "Head2|2024", "Feed report"},
                     File.ReadAllLines(Path.Combine(msDir, "Tpl.PDF")).Select(Function(s) s.Replace(ControlChars.Tab, "|")).Where(Function(s) s.StartsWith("Head") OrElse s = "Feed report"))
    End Sub

    ' A template added where decimals are written with a comma keeps its fractional
    ' margins and column widths.
    <Fact>
    Public Sub TemplateAddedUnderCommaDecimals_KeepsItsFractions()
        cReport.Database.CloseConnection()
        cReport.Database.DatabaseType = mCommonGlobals.DataSourceType.Access
        cReport.Database.MDBPath = NewDb("comma.mdb")
        ' SaveToFile is not set here; this test only adds a template and never exports.
        Dim oReport As New cReport With {.ApplicationName = "JALNENEX", .ReportType = "T"}
        Assert.True(oReport.StartReport(), oReport.ErrorMessage)
        oReport.ReportName = "Mine"
        Dim oCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' German formatting writes 0.5 as "0,5", so any value formatted through the current
        ' culture on its way into SQL would show up as changed.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Assert.True(cReport.Database.OpenConnection())    ' as ShowMaintenance does before the setup form adds one
            Assert.True(oReport.AddReport(), oReport.ErrorMessage)
        Finally
            ' The culture is restored in Finally so a failed assertion does not leak German
            ' formatting into other tests.
            Threading.Thread.CurrentThread.CurrentCulture = oCulture
            cReport.Database.CloseConnection()
        End Try
        Dim oDb As cDatabase = Open("comma.mdb")
        ' The expected values are the template's margin of 0.5, the widest column at 1.5, and four
        ' detail rows (two sections of two columns) under the new ID 2. Results are converted with
        ' the invariant culture so the text compared does not depend on the machine.
        Assert.Equal("0.5 1.5 4", String.Join(" ", {Exec(oDb, "SELECT MarginLeft FROM tblGeneral WHERE ReportId = 2", mCommonGlobals.CommandType.ExecuteScalar),
                     Exec(oDb, "SELECT MAX(ColWidth) FROM tblReportDetails WHERE ReportId = 2", mCommonGlobals.CommandType.ExecuteScalar),
                     Exec(oDb, "SELECT COUNT(*) FROM tblReportDetails WHERE ReportId = 2", mCommonGlobals.CommandType.ExecuteScalar)}.Select(Function(o) Convert.ToString(o, Globalization.CultureInfo.InvariantCulture))))
        oDb.CloseConnection()
    End Sub

    ' A new report database's template, changed by sSql, ready to be added again under the name Mine.
    Private Function TemplateToAdd(ByVal sDbName As String, ByVal sSql As String) As cReport
        ' The shared connection may still be open from an earlier test, so it is closed before
        ' MDBPath changes.
        cReport.Database.CloseConnection()
        cReport.Database.DatabaseType = mCommonGlobals.DataSourceType.Access
        cReport.Database.MDBPath = NewDb(sDbName)
        Dim oDb As cDatabase = Open(sDbName)
        Exec(oDb, sSql)
        oDb.CloseConnection()
        Dim oReport As New cReport With {.ApplicationName = "JALNENEX", .ReportType = "T"}
        Assert.True(oReport.StartReport(), oReport.ErrorMessage)
        oReport.ReportName = "Mine"
        ' The connection is left open for the caller's AddReport, as at the earlier culture test;
        ' the next test closes it first.
        Assert.True(cReport.Database.OpenConnection())
        Return oReport
    End Function

    ' A template added keeps the alignments of the one it is made from.
    <Fact>
    Public Sub TemplateAdded_KeepsLeftAndRightAlignment()
        Dim oReport As cReport = TemplateToAdd("align.mdb", "UPDATE tblReportDetails SET DetailAlign = 'Right'")
        Assert.True(oReport.AddReport(), oReport.ErrorMessage)
        Dim oDb As cDatabase = Open("align.mdb")
        ' The title's Left and the details' Right must both come through unchanged from template 1
        ' to the new report 2.
        Assert.Equal("Left Right", Exec(oDb, "SELECT TitleAlign FROM tblGeneral WHERE ReportId = 2", mCommonGlobals.CommandType.ExecuteScalar) & " " &
                     Exec(oDb, "SELECT DetailAlign FROM tblReportDetails WHERE ReportId = 2 AND SectionId = 1 AND ColNumber = 1", mCommonGlobals.CommandType.ExecuteScalar))
        oDb.CloseConnection()
    End Sub

    ' A template whose detail rows cannot all be written (the new id's first row is taken) is not
    ' added, and none of its rows stay.
    <Fact>
    Public Sub TemplateAddFailingOnADetailRow_LeavesNothing()
        ' Takes the key (2, 1, 1) that the new report's first detail row would need, so writing
        ' that row fails.
        Dim oReport As cReport = TemplateToAdd("half.mdb", "INSERT INTO tblReportDetails (ReportId, SectionId, ColNumber) VALUES (2, 1, 1)")
        Assert.False(oReport.AddReport())
        Dim oDb As cDatabase = Open("half.mdb")
        ' No tblReportName row with ID 2 may remain, which shows the rows already written were
        ' undone.
        Assert.Equal(0, CInt(Exec(oDb, "SELECT COUNT(*) FROM tblReportName WHERE ReportId = 2", mCommonGlobals.CommandType.ExecuteScalar)))
        oDb.CloseConnection()
    End Sub

    ' In maintenance of the saved template (programmer use), columns 2 and 4 of five are deleted and the last one's
    ' description is edited; the save keeps columns 1, 3 and 5, numbered 1 to 3. Each column
    ' is picked by its row header and deleted with the Delete key; the top margin typed is saved.
    <Fact>
    Public Sub Maintenance_TwoColumnsDeletedFromSavedTemplate()
        cReport.Database.CloseConnection()
        cReport.Database.DatabaseType = mCommonGlobals.DataSourceType.Access
        cReport.Database.MDBPath = NewDb("del.mdb")
        Dim oDb As cDatabase = Open("del.mdb")
        ' Adds columns 3 to 5 to section 2, giving five columns in Rows.
        For iCol As Integer = 3 To 5
            Exec(oDb, "INSERT INTO tblReportDetails (ReportId, SectionId, ColNumber, ColVisible, ColWidth, ColFormat, ColText, HeaderSize, HeaderAlign, DetailSize, DetailAlign, OrderNo, DetailWidth) " &
                      $"VALUES (1, 2, {iCol}, 'Y', 1.5, 'String', 'Rows{iCol}', 8, 'Left', 8, 'Left', 0, 1)")
        Next
        oDb.CloseConnection()
        Dim oReport As New cReport With {.ApplicationName = "JALNENEX", .ReportType = "T", .ForProgrammerUse = True}
        ' ShowMaintenance opens forms modally; each one that appears is handled according to its
        ' type name.
        Answered(Sub() Assert.True(oReport.ShowMaintenance(), oReport.ErrorMessage), Sub(f)
                                                                                       Select Case f.GetType().Name
                                                                                           Case "frmReportSetup"
                                                                                               Field(f, "btnRptLookup").PerformClick()
                                                                                               Field(f, "cmbSections").SelectedIndex = 2
                                                                                               Dim oGrid As DataGridView = Field(f, "grdDetails")
                                                                                               ' Column 2, then column 4, the third row once column 2 is gone.
                                                                                               For Each iRow As Integer In {1, 2}
                                                                                                   MouseClick(oGrid.Rows(iRow).HeaderCell)
                                                                                                   ' Sends a key-down message (&H100) for the Delete
                                                                                                   ' key straight to the grid's WndProc through
                                                                                                   ' reflection, as pressing Delete on the selected row
                                                                                                   ' would.
                                                                                                   GetType(Control).GetMethod("WndProc", AnyMember).Invoke(oGrid, {Message.Create(oGrid.Handle, &H100, New IntPtr(Keys.Delete), IntPtr.Zero)})
                                                                                               Next
                                                                                               ' After the two deletions, row 2 holds the former
                                                                                               ' column 5; its description cell is set to "Edited".
                                                                                               TypeIn(oGrid, 2, 1, "Edited")
                                                                                               TypeKeys(Field(f, "txtTop"), "2.5")
                                                                                               Field(f, "btnSave").PerformClick()
                                                                                               ' Save and Cancel are pressed in that order, so only
                                                                                               ' the saved state reaches the file before the form
                                                                                               ' closes.
                                                                                               Field(f, "btnCancel").PerformClick()
                                                                                           Case "frmReportNameLookUp"
                                                                                               ' Ticks the first cell of the first listed report,
                                                                                               ' then runs the Accept handler by name.
                                                                                               Field(f, "grdReports")(0, 0).Value = True
                                                                                               Invoke(f, "btnAccept_Click")
                                                                                           Case Else
                                                                                               ' Any other dialog, such as a confirmation, is
                                                                                               ' answered Yes.
                                                                                               Reply(f, DialogResult.Yes)
                                                                                       End Select
                                                                                   End Sub)
        ' Closes the connection maintenance used before the file is opened again to check it.
        cReport.Database.CloseConnection()
        oDb = Open("del.mdb")
        ' A null ColDesc joins as empty text, hence the trailing spaces on the first two expected
        ' rows.
        Assert.Equal({"1 Rows1 ", "2 Rows3 ", "3 Rows5 Edited"}, oDb.GetDataTableUsingDataReader("SELECT ColNumber, ColText, ColDesc FROM tblReportDetails WHERE ReportId = 1 AND SectionId = 2 ORDER BY ColNumber", "t").Rows.
                     Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray)))
        ' The 2.5 typed into txtTop must come back as the saved top margin.
        Assert.Equal(2.5, CDbl(oDb.ExecuteQuery(mCommonGlobals.CommandType.ExecuteScalar, "SELECT MarginTop FROM tblGeneral WHERE ReportId = 1")))
        oDb.CloseConnection()
    End Sub

    ' The schema check on a database without DBInfo: the table its transaction makes is committed
    ' before the upgrade's own connections write the version into it.
    <Fact>
    Public Sub DBCheck_UpgradesDatabaseWithoutDBInfo()
        Dim sClient As String = NewDb("noinfo.mdb", True)
        Dim oDb As cDatabase = Open("noinfo.mdb")
        ' Dropping DBInfo removes the table the version is normally read from.
        Exec(oDb, "DROP TABLE DBInfo")
        oDb.CloseConnection()
        ' Client and master are the same file, and an empty version is passed. The call must still
        ' succeed and create DBInfo, which is checked for 7.0 next.
        Assert.True(New cDBCheck With {.ClientDatabasePath = sClient, .MasterDatabasePath = sClient}.GetReportDataVersion(""))
        oDb = Open("noinfo.mdb")
        Assert.Equal("7.0", Exec(oDb, "SELECT DBValue FROM DBInfo WHERE DBKey = 'DBVersion'", mCommonGlobals.CommandType.ExecuteScalar))
        oDb.CloseConnection()
    End Sub
End Class
