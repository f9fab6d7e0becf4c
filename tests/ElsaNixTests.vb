Imports System.IO
Imports Xunit
Imports ElsaNix
Imports PriroZo

' The report library on report-setup databases built here with the columns its code reads and writes.
Public Class ElsaNixTests
    ''' <summary>
    ''' A temp folder per test instance; xUnit makes a new instance for each test, so the database
    ''' file names used below can repeat from test to test.
    ''' </summary>
    Private ReadOnly msDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "en" & Guid.NewGuid().ToString("N"))).FullName

    ''' <summary>
    ''' Runs before each test and points the language loaders of the report library and of PriroZo
    ''' at the built files.
    ''' </summary>
    Public Sub New()
        ' The shipped language files, which the build writes beside the tests.
        Dim sLang As String = Path.Combine(Path.GetDirectoryName(GetType(ElsaNixTests).Assembly.Location), "LanguageFile")
        ElsaNix.cLangInitialize.LanguageFilePath = sLang
        PriroZo.cLangInitialize.LanguageFilePath = sLang
    End Sub

    ''' <summary>
    ''' The seven columns of one text block: the text itself, its font name, size, bold, italic,
    ''' alignment and colour, with # marking the numeric ones. Txt("Title") gives "Title
    ''' TitleFontName TitleFontSize# TitleBold TitleItalic TitleAlign TitleColor# ", and its
    ''' trailing space separates it from the next name.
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
    ''' The connection is left open for callers to close; only MDBPath is set, not DatabaseName.
    ''' </summary>
    Private Function Open(ByVal sName As String) As cDatabase
        Dim oDb As New cDatabase With {.DatabaseType = mCommonGlobals.DataSourceType.Access, .MDBPath = Path.Combine(msDir, sName)}
        Assert.True(oDb.OpenConnection(), oDb.ErrorMsg)
        Return oDb
    End Function

    ''' <summary>
    ''' Fails the test on any database error and names the SQL. With ExecuteScalar it returns the
    ''' first value; otherwise it returns whatever ExecuteQuery gives for a non-query.
    ''' </summary>
    Private Shared Function Exec(ByVal oDb As cDatabase, ByVal sSql As String, Optional ByVal uType As mCommonGlobals.CommandType = mCommonGlobals.CommandType.ExecuteNonQuery) As Object
        Exec = oDb.ExecuteQuery(uType, sSql)
        Assert.True(oDb.ErrorMsg = "", oDb.ErrorMsg & " " & sSql)
    End Function

    ' A report-setup database with one default template 'Tpl' of type 'T': a same-row section
    ' 'Head' and a next-row section 'Rows', two columns each. An old (7.0) one lacks
    ' tblPositions and tblGeneral.PaperSize.
    Private Function NewDb(ByVal sName As String, Optional ByVal bOld As Boolean = False) As String
        ' Dispose releases the new, empty file at once, so the database can open it.
        File.Create(Path.Combine(msDir, sName)).Dispose()
        Dim oDb As cDatabase = Open(sName)
        ' tblPositions, with its three-column key, exists only in the new schema.
        For Each sTable As String In masTables.Concat(If(bOld, {}, {"tblPositions ReportId#! SectionId#! PositionOnReport!"}))
            ' Split on spaces, the table name comes first; new databases also get
            ' tblGeneral.PaperSize as its last column.
            Dim asCol() As String = (sTable & If(Not bOld AndAlso sTable.StartsWith("tblGeneral"), " PaperSize", "")).Split(" "c)
            ' Key columns carry !, possibly after #, and both marks are trimmed, so "ReportId#!"
            ' gives ReportId.
            Dim asKey() As String = asCol.Where(Function(s) s.EndsWith("!")).Select(Function(s) s.TrimEnd("#"c, "!"c)).ToArray()
            ' Each column loses its !, then # gives Number and anything else gives TEXT(255). For
            ' example, tblPositions becomes "CREATE TABLE tblPositions (ReportId Number,SectionId
            ' Number,PositionOnReport TEXT(255), PRIMARY KEY
            ' (ReportId,SectionId,PositionOnReport))", and a table with no key columns, such as
            ' UpDatedReports, gets no key clause.
            Exec(oDb, "CREATE TABLE " & asCol(0) & " (" & String.Join(",", asCol.Skip(1).Select(Function(s) s.TrimEnd("!"c)).Select(Function(s) If(s.EndsWith("#"), s.TrimEnd("#"c) & " Number", s & " TEXT(255)"))) &
                      If(asKey.Any(), ", PRIMARY KEY (" & String.Join(",", asKey) & ")", "") & ")")
        Next
        ' The upgrade test expects an old client to end at 9.0.
        Exec(oDb, $"INSERT INTO DBInfo VALUES ('DBVersion', '{If(bOld, "7.0", "9.0")}')")
        ' Report 1, found by NewReport's application and type (JALNENEX, T), is both a system
        ' report and the default.
        Exec(oDb, "INSERT INTO tblReportName VALUES (1, 'Tpl', 'JALNENEX', 'T', 'Y', 'Y')")
        ' NoOfSections matches the two sections inserted below.
        Exec(oDb, "INSERT INTO tblGeneral (ReportId, ReportDesc, MarginLeft, MarginRight, MarginTop, MarginBottom, PageLocation, DateLocation, Title, TitleAlign, PrintPortrait, NoOfSections) " &
                  "VALUES (1, 'Test', 0.5, 0.5, 0.5, 0.5, 'None', 'None', 'Feed report', 'Left', 'Y', 2)")
        ' Each string, split on commas, gives the section id, its quoted name, its SectionType and
        ' its PosOnReport. These are spliced into the SQL as they are, and the leading spaces the
        ' split leaves do no harm there.
        For Each sSec As String In {"1, 'Head', 2, 'RH'", "2, 'Rows', 1, 'RD'"}
            Dim asSec() As String = sSec.Split(","c)
            ' SequenceNo reuses the section id, so Head comes before Rows, as the exported lines
            ' show.
            Exec(oDb, $"INSERT INTO tblSections (ReportId, SectionId, SectionVisible, SectionName, TitleFontSize, TitleAlign, SectionType, PosOnReport, SequenceNo) VALUES (1, {asSec(0)}, 'Y', {asSec(1)}, 8, 'Left', {asSec(2)}, {asSec(3)}, {asSec(0)})")
            For iCol As Integer = 1 To 2
                Exec(oDb, "INSERT INTO tblReportDetails (ReportId, SectionId, ColNumber, ColVisible, ColWidth, ColFormat, ColText, HeaderSize, HeaderAlign, DetailSize, DetailAlign, OrderNo, DetailWidth) " &
                          $"VALUES (1, {asSec(0)}, {iCol}, 'Y', 1.5, 'String', '{asSec(1).Trim(" "c, "'"c)}{iCol}', 8, 'Left', 8, 'Left', 0, 1)")
            Next
        Next
        ' The customer settings test checks that UserName stays Tester.
        Exec(oDb, "INSERT INTO tblCustomerSettings (Application_Name, UserName) VALUES ('JALNENEX', 'Tester')")
        oDb.CloseConnection()
        Return Path.Combine(msDir, sName)
    End Function

    ''' <summary>
    ''' The report returned looks up type T of JALNENEX, which is the template NewDb writes.
    ''' </summary>
    Private Function NewReport(ByVal sDbFile As String) As cReport
        ' Another test may have left the shared connection open on its own file.
        cReport.Database.CloseConnection()
        cReport.Database.DatabaseType = mCommonGlobals.DataSourceType.Access
        cReport.Database.MDBPath = sDbFile
        Return New cReport With {.ApplicationName = "JALNENEX", .ReportType = "T"}
    End Function

    <Fact>
    Public Sub ReportFromDefaultTemplate_ExportsTheFilledSections()
        Dim oReport As cReport = NewReport(NewDb("rpt.mdb"))
        ' Saved as a PDF in msDir and named after the report, as Tpl.PDF below; the test reads it
        ' back as text lines whose cells are separated by tabs.
        oReport.SaveToFile = True
        oReport.OutPutFormat = EnumOututFormat.PDF
        oReport.ExportPath = msDir
        Assert.True(oReport.StartReport(), oReport.ErrorMessage)
        Assert.Equal("Tpl", oReport.ReportName)
        Assert.True(oReport.StartSection("Head"))
        ' In a same-row section a single index picks the column, so these values go into columns 1
        ' and 2.
        oReport.CurrentSection(1) = "Mill A"
        oReport.CurrentSection(2) = "2024"
        Assert.True(oReport.EndSection())
        Assert.True(oReport.StartSection("Rows"))
        For Each sFeed As String In {"Corn", "Soy"}
            ' AddRow returns the new row's index, which the two-index form takes after the column.
            Dim iRow As Integer = oReport.CurrentSection.AddRow()
            oReport.CurrentSection(1, iRow) = sFeed
            oReport.CurrentSection(2, iRow) = sFeed.Length & " kg"
        Next
        Assert.True(oReport.EndSection())
        ' An unknown section is refused without stopping the report, which still ends
        ' successfully.
        Assert.False(oReport.StartSection("Nope"))
        Assert.True(oReport.EndReport(), oReport.ErrorMessage)
        ' Title, the same-row pairs one line per OrderNo, the empty title of the detail section, its table.
        Assert.Equal({"Feed report", "Head1|Mill A", "Head2|2024", "", "Rows1|Rows2", "Corn|4 kg", "Soy|3 kg"},
                     File.ReadAllLines(Path.Combine(msDir, "Tpl.PDF")).Select(Function(s) s.Replace(ControlChars.Tab, "|")))
    End Sub

    <Fact>
    Public Sub DBCheck_UpgradesOldDatabaseAndCopiesNewSystemReports()
        ' The client has the old 7.0 schema and the master has the new one.
        Dim sClient As String = NewDb("client.mdb", True), sMaster As String = NewDb("master.mdb")
        Dim oDb As cDatabase = Open("client.mdb")
        ' The client's own template stops being a system report, so the client has no system
        ' report before the update.
        Exec(oDb, "UPDATE tblReportName SET SystemReport = 'N'")
        oDb.CloseConnection()
        oDb = Open("master.mdb")
        ' One update of type T in the master, whose template gets a new title so the copy can be
        ' told apart from the client's template.
        Exec(oDb, "INSERT INTO UpDatedReports VALUES ('JALNENEX', 'T', 1)")
        Exec(oDb, "UPDATE tblGeneral SET Title = 'New title'")
        oDb.CloseConnection()
        Dim oCheck As New cDBCheck With {.ClientDatabasePath = sClient, .MasterDatabasePath = sMaster, .ReportDataVersion = "1.0"}
        Assert.True(oCheck.UpdateReportData())
        ' No connection is left open: SQLite keeps a file's -wal only while one is.
        Assert.False(File.Exists(sClient & "-wal") OrElse File.Exists(sMaster & "-wal"))
        Dim sVersion As String = ""
        ' The version stored is the ReportDataVersion the check was given.
        Assert.True(oCheck.GetReportDataVersion(sVersion))
        Assert.Equal("1.0", sVersion)
        oDb = Open("client.mdb")
        ' The client's schema is raised from 7.0 to 9.0.
        Assert.Equal("9.0", Exec(oDb, "SELECT DBValue FROM DBInfo WHERE DBKey = 'DBVersion'", mCommonGlobals.CommandType.ExecuteScalar))
        Assert.Equal("New title", Exec(oDb, "SELECT Title FROM tblGeneral INNER JOIN tblReportName ON tblGeneral.ReportId = tblReportName.ReportId WHERE SystemReport = 'Y'", mCommonGlobals.CommandType.ExecuteScalar))
        ' The copied system report is not the default.
        Assert.Equal("N", Exec(oDb, "SELECT IsDefault FROM tblReportName WHERE SystemReport = 'Y'", mCommonGlobals.CommandType.ExecuteScalar))
        ' Exec fails the test on an error, so this query proves that tblGeneral.PaperSize and
        ' tblPositions now exist in the client; the count itself is not checked.
        Exec(oDb, "SELECT COUNT(PaperSize) FROM tblGeneral, tblPositions", mCommonGlobals.CommandType.ExecuteScalar)
        oDb.CloseConnection()
        ' 1.0 is accepted and 1.1 is not.
        Assert.True(oCheck.ValidReportDataVersion("1.0"))
        Assert.False(oCheck.ValidReportDataVersion("1.1"))
    End Sub

    ' Master updates where T's older version equals U's newest, T has two system reports and U none in the
    ' master, over a client whose old system report of T has the highest ID: T's reports are copied once,
    ' each under its own ID with its own rows and none of the old report's, and nothing is copied for U.
    <Fact>
    Public Sub DBCheck_CopiesEachUpdatedTypeOnceAndNothingForATypeWithoutReport()
        Dim sClient As String = NewDb("client.mdb"), sMaster As String = NewDb("master.mdb")
        Dim oDb As cDatabase = Open("client.mdb")
        ' The client's Tpl becomes a plain template and is kept through the update.
        Exec(oDb, "UPDATE tblReportName SET SystemReport = 'N'")
        ' Report 2 is the old system report of T, with the highest id in the client; none of its
        ' rows may end up under a copy.
        Exec(oDb, "INSERT INTO tblReportName VALUES (2, 'Old', 'JALNENEX', 'T', 'Y', 'N')")
        Exec(oDb, "INSERT INTO tblGeneral (ReportId, Title) VALUES (2, 'Old title')")
        oDb.CloseConnection()
        oDb = Open("master.mdb")
        ' T has updates 1 and 2; U has update 1 but no report in the master.
        For Each sRow As String In {"'T', 1", "'T', 2", "'U', 1"}
            Exec(oDb, "INSERT INTO UpDatedReports VALUES ('JALNENEX', " & sRow & ")")
        Next
        ' A second system report of T, id 5, so T has two reports to copy.
        Exec(oDb, "INSERT INTO tblReportName VALUES (5, 'Tpl2', 'JALNENEX', 'T', 'Y', 'N')")
        Exec(oDb, "INSERT INTO tblGeneral (ReportId, Title) VALUES (5, 'Second')")
        oDb.CloseConnection()
        Assert.True(New cDBCheck With {.ClientDatabasePath = sClient, .MasterDatabasePath = sMaster, .ReportDataVersion = "1.0"}.UpdateReportData())
        oDb = Open("client.mdb")
        ' Three rows in each table: the client's own template and the two copies, with Old gone
        ' and no second copy of T's reports.
        Assert.Equal("3 3", Exec(oDb, "SELECT COUNT(*) FROM tblReportName", mCommonGlobals.CommandType.ExecuteScalar) & " " &
                     Exec(oDb, "SELECT COUNT(*) FROM tblGeneral", mCommonGlobals.CommandType.ExecuteScalar))
        ' Ordered by id, each copy's name and title pair up, so no copy took Old's title.
        Assert.Equal({"Tpl Feed report", "Tpl2 Second"}, oDb.GetDataTableUsingDataReader("SELECT ReportName, Title FROM tblReportName INNER JOIN tblGeneral ON tblReportName.ReportId = tblGeneral.ReportId " &
                     "WHERE SystemReport = 'Y' ORDER BY tblReportName.ReportId", "t").Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & r(1)))
        oDb.CloseConnection()
    End Sub

    ' The width left inside the margins is that of the paper size chosen, across the page as turned.
    <Fact>
    Public Sub PageWidth_FollowsThePaperSize()
        ' Legal is 14 inches across when turned and Tabloid is 11 inches upright; the expected 13
        ' and 10 are each one inch under those widths.
        Dim oPage As New cPageSetting With {.PageType = EnumPaperSize.PaperSize_Legal, .Orientation = EnumPageOrientation.Landscape}
        Dim nLegal As Single = oPage.AvailablePageWidth
        oPage.PageType = EnumPaperSize.PaperSize_Tabloid
        oPage.Orientation = EnumPageOrientation.Potrait
        ' Both widths are checked in one string, in the order they were read.
        Assert.Equal("13 10", nLegal & " " & oPage.AvailablePageWidth)
    End Sub

    <Fact>
    Public Sub TemplateIsAddedCopiedAndDeleted()
        Dim sDb As String = NewDb("tpl.mdb")
        Dim oReport As cReport = NewReport(sDb)
        Assert.True(oReport.StartReport(), oReport.ErrorMessage)
        ' AddReport saves the loaded template, with its sections and columns, under this new name.
        oReport.ReportName = "Mine"
        Assert.True(cReport.Database.OpenConnection())    ' as ShowMaintenance does before the setup form adds one
        Assert.True(oReport.AddReport(), oReport.ErrorMessage)
        Assert.True(oReport.CopyReport("Mine", "Copy"), oReport.ErrorMessage)
        ' A second copy onto the existing name Copy is refused.
        Assert.False(oReport.CopyReport("Mine", "Copy"))
        oReport.ReportName = "Copy"
        Assert.True(oReport.DeleteReport(), oReport.ErrorMessage)
        ' Copy is already gone, so deleting it again fails.
        Assert.False(oReport.DeleteReport())
        Dim oDb As cDatabase = Open("tpl.mdb")
        Dim oRows = oDb.GetDataTableUsingDataReader("SELECT ReportName, NoOfSections FROM tblReportName INNER JOIN tblGeneral ON tblReportName.ReportId = tblGeneral.ReportId ORDER BY tblReportName.ReportId", "t").Rows
        ' Only Tpl and Mine are left, each with two sections.
        Assert.Equal({"Tpl 2", "Mine 2"}, oRows.Cast(Of DataRow).Select(Function(r) r(0) & " " & r(1)))
        ' Mine, id 2, has two columns in each of its two sections, so four detail rows.
        Assert.Equal(4, CInt(Exec(oDb, "SELECT COUNT(*) FROM tblReportDetails WHERE ReportId = 2", mCommonGlobals.CommandType.ExecuteScalar)))
        oDb.CloseConnection()
    End Sub

    ' In maintenance of the saved template (programmer use), columns 2 and 4 of five are deleted and the last one's
    ' description is edited; the save keeps columns 1, 3 and 5, numbered 1 to 3. Each column
    ' is picked by its row header and deleted with the Delete key; the top margin typed is saved.
    <Fact>
    Public Sub Maintenance_TwoColumnsDeletedFromSavedTemplate()
        Dim oReport As cReport = NewReport(NewDb("del.mdb"))
        Dim oDb As cDatabase = Open("del.mdb")
        ' Columns 3 to 5 of section 2 give Rows five columns.
        For iCol As Integer = 3 To 5
            Exec(oDb, "INSERT INTO tblReportDetails (ReportId, SectionId, ColNumber, ColVisible, ColWidth, ColFormat, ColText, HeaderSize, HeaderAlign, DetailSize, DetailAlign, OrderNo, DetailWidth) " &
                      $"VALUES (1, 2, {iCol}, 'Y', 1.5, 'String', 'Rows{iCol}', 8, 'Left', 8, 'Left', 0, 1)")
        Next
        oDb.CloseConnection()
        oReport.ForProgrammerUse = True
        ' The handler works on each form by its type name and answers any other dialog with Yes.
        Answered(Sub() Assert.True(oReport.ShowMaintenance(), oReport.ErrorMessage), Sub(f)
                                                                                       Select Case f.GetType().Name
                                                                                           Case "frmReportSetup"
                                                                                               Field(f, "btnRptLookup").PerformClick()
                                                                                               Field(f, "cmbSections").SelectedIndex = 2
                                                                                               Dim oGrid As DataGridView = Field(f, "grdDetails")
                                                                                               ' Column 2, then column 4, the third row once column 2 is gone.
                                                                                               For Each iRow As Integer In {1, 2}
                                                                                                   MouseClick(oGrid.Rows(iRow).HeaderCell)
                                                                                                   ' WndProc is protected, so it is called through
                                                                                                   ' reflection with a key-down message (&H100) for
                                                                                                   ' Delete, as if the key were pressed on the grid.
                                                                                                   GetType(Control).GetMethod("WndProc", AnyMember).Invoke(oGrid, {Message.Create(oGrid.Handle, &H100, New IntPtr(Keys.Delete), IntPtr.Zero)})
                                                                                               Next
                                                                                               TypeIn(oGrid, 2, 1, "Edited")
                                                                                               TypeKeys(Field(f, "txtTop"), "2.5")
                                                                                               ' Save is clicked before Cancel closes the form, so
                                                                                               ' the edits are kept.
                                                                                               Field(f, "btnSave").PerformClick()
                                                                                               Field(f, "btnCancel").PerformClick()
                                                                                           Case "frmReportNameLookUp"
                                                                                               ' Ticks the first report in the lookup before
                                                                                               ' accepting it.
                                                                                               Field(f, "grdReports")(0, 0).Value = True
                                                                                               Invoke(f, "btnAccept_Click")
                                                                                           Case Else
                                                                                               Reply(f, DialogResult.Yes)
                                                                                       End Select
                                                                                   End Sub)
        ' The shared connection is closed before the file is opened on its own.
        cReport.Database.CloseConnection()
        oDb = Open("del.mdb")
        ' An unset ColDesc joins as empty, hence the trailing space in the first two lines.
        Assert.Equal({"1 Rows1 ", "2 Rows3 ", "3 Rows5 Edited"}, oDb.GetDataTableUsingDataReader("SELECT ColNumber, ColText, ColDesc FROM tblReportDetails WHERE ReportId = 1 AND SectionId = 2 ORDER BY ColNumber", "t").Rows.
                     Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray)))
        Assert.Equal(2.5, CDbl(oDb.ExecuteQuery(mCommonGlobals.CommandType.ExecuteScalar, "SELECT MarginTop FROM tblGeneral WHERE ReportId = 1")))
        oDb.CloseConnection()
    End Sub

    ' Copying a template whose source name no template of the type has fails and adds none.
    <Fact>
    Public Sub TemplateCopiedFromMissingSource_Fails()
        Dim sDb As String = NewDb("nosrc.mdb")
        Dim oReport As cReport = NewReport(sDb)
        ' No template named Nope exists for type T.
        Assert.False(oReport.CopyReport("Nope", "Copy"))
        Assert.Equal("Error while copying the report.", oReport.ErrorMessage)
        Dim oDb As cDatabase = Open("nosrc.mdb")
        ' Only the original template is left.
        Assert.Equal(1, CInt(Exec(oDb, "SELECT COUNT(*) FROM tblReportName", mCommonGlobals.CommandType.ExecuteScalar)))
        oDb.CloseConnection()
    End Sub

    ' A new report database's template, changed by sSql, ready to be added again under the name Mine.
    Private Function TemplateToAdd(ByVal sDbName As String, ByVal sSql As String) As cReport
        Dim sDb As String = NewDb(sDbName)
        Dim oDb As cDatabase = Open(sDbName)
        ' sSql changes the template before it is loaded.
        Exec(oDb, sSql)
        oDb.CloseConnection()
        Dim oReport As cReport = NewReport(sDb)
        Assert.True(oReport.StartReport(), oReport.ErrorMessage)
        oReport.ReportName = "Mine"
        ' The shared connection is opened before AddReport, as in the add test above.
        Assert.True(cReport.Database.OpenConnection())
        Return oReport
    End Function

    ' A template added keeps the alignments of the one it is made from.
    <Fact>
    Public Sub TemplateAdded_KeepsLeftAndRightAlignment()
        ' Only DetailAlign becomes Right, so the Left title and Right detail checked below can
        ' only come from copying each value.
        Dim oReport As cReport = TemplateToAdd("align.mdb", "UPDATE tblReportDetails SET DetailAlign = 'Right'")
        Assert.True(oReport.AddReport(), oReport.ErrorMessage)
        Dim oDb As cDatabase = Open("align.mdb")
        ' The added template takes id 2.
        Assert.Equal("Left Right", Exec(oDb, "SELECT TitleAlign FROM tblGeneral WHERE ReportId = 2", mCommonGlobals.CommandType.ExecuteScalar) & " " &
                     Exec(oDb, "SELECT DetailAlign FROM tblReportDetails WHERE ReportId = 2 AND SectionId = 1 AND ColNumber = 1", mCommonGlobals.CommandType.ExecuteScalar))
        oDb.CloseConnection()
    End Sub

    ' A template whose detail rows cannot all be written (the new id's first row is taken) is not
    ' added, and none of its rows stay.
    <Fact>
    Public Sub TemplateAddFailingOnADetailRow_LeavesNothing()
        ' NewDb's template is id 1, so the added one takes id 2. This row takes that template's
        ' first detail key (2, 1, 1) ahead of it, so the copy's first detail insert breaks the
        ' key.
        Dim oReport As cReport = TemplateToAdd("half.mdb", "INSERT INTO tblReportDetails (ReportId, SectionId, ColNumber) VALUES (2, 1, 1)")
        Assert.False(oReport.AddReport())
        Dim oDb As cDatabase = Open("half.mdb")
        ' Not even the tblReportName row stays, so the whole add is undone.
        Assert.Equal(0, CInt(Exec(oDb, "SELECT COUNT(*) FROM tblReportName WHERE ReportId = 2", mCommonGlobals.CommandType.ExecuteScalar)))
        oDb.CloseConnection()
    End Sub

    ' In the customer settings dialog, a logo picker cancelled keeps the saved logo, and Accept saves it again.
    <Fact>
    Public Sub CustomerSettings_LogoPickCancelledKeepsTheSavedLogo()
        Dim sDb As String = NewDb("cust.mdb")
        Dim oDb As cDatabase = Open("cust.mdb")
        ' A saved logo and alignment that the dialog must not change.
        Exec(oDb, "UPDATE tblCustomerSettings SET CustomerLogoFile = 'C:\Logos\mill.bmp', CustomerLogoAlignment = 'Right'")
        oDb.CloseConnection()
        Dim oReport As cReport = NewReport(sDb)
        ' The list names the settings form and one other dialog, the logo picker, which the else
        ' branch cancels; no other window opened.
        Assert.Equal({"frmAbbreviatedReportSetup[]", "DialogForm[]"},
                     Answered(Sub() Assert.True(oReport.ShowAbbMaintenance(), oReport.ErrorMessage),
                              Sub(f)
                                  If TypeOf f Is frmAbbreviatedReportSetup Then
                                      Field(f, "btnCustSelectLogo").PerformClick()
                                      ' Accept is clicked after the picker was cancelled, which
                                      ' saves the settings again.
                                      Field(f, "btnAccept").PerformClick()
                                  Else
                                      Reply(f, DialogResult.Cancel, Nothing, "Cancel")
                                  End If
                              End Sub))
        oDb = Open("cust.mdb")
        Dim oRow As DataRow = oDb.GetDataTableUsingDataReader("SELECT CustomerLogoFile, CustomerLogoAlignment, UserName FROM tblCustomerSettings", "t").Rows(0)
        ' Logo and alignment are unchanged, and UserName is untouched.
        Assert.Equal("C:\Logos\mill.bmp|Right|Tester", String.Join("|", oRow.ItemArray))
        oDb.CloseConnection()
    End Sub

    ' A same-row section ended before any value was written to it (the grid still its 1x1 placeholder)
    ' is rendered with its headers and empty values.
    <Fact>
    Public Sub SameRowSectionWithoutValues_ExportsItsHeaders()
        Dim oReport As cReport = NewReport(NewDb("empty.mdb"))
        oReport.SaveToFile = True
        oReport.OutPutFormat = EnumOututFormat.PDF
        oReport.ExportPath = msDir
        Assert.True(oReport.StartReport(), oReport.ErrorMessage)
        Assert.True(oReport.StartSection("Head"))
        ' Ended with no value set.
        Assert.True(oReport.EndSection())
        Assert.True(oReport.EndReport(), oReport.ErrorMessage)
        ' Only the title and the two headers: there is no value line, and nothing for Rows, which
        ' was never started.
        Assert.Equal({"Feed report", "Head1", "Head2"}, File.ReadAllLines(Path.Combine(msDir, "Tpl.PDF")).Select(Function(s) s.Replace(ControlChars.Tab, "|")))
    End Sub
End Class
